/*
 * Message row: SMSId, Type and ValidTime are ints, BeginTime a DateTime, and UserID is text.
 */
using System;

namespace Model
{
    public class SMSModel
    {
        public int ID { get; set; }
        public int SMSId { get; set; }
        public int Type { get; set; }
        public int ValidTime { get; set; }
        public DateTime BeginTime { get; set; }
        public string Content { get; set; }
        public string UserID { get; set; }
    }
}
