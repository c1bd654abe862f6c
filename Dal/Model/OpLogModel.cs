/*
 * Operation log row from a device (DeviceID). OpTime is a non-nullable DateTime, and Obj1 to Obj4
 * are plain text.
 */
using System;

namespace Model
{
    public class OpLogModel
    {
        public int ID { get; set; }
        public string Operator { get; set; }
        public string OpType { get; set; }
        public DateTime OpTime { get; set; }
        public string User { get; set; }
        public string Obj1 { get; set; }
        public string Obj2 { get; set; }
        public string Obj3 { get; set; }
        public string Obj4 { get; set; }
        public string DeviceID { get; set; }
    }
}
