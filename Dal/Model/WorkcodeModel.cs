/*
 * Work code and its name, kept per device by DevSN.
 */
using System;

namespace Model
{
    public class WorkcodeModel
    {
        public int ID { get; set; }
        public string WorkCode { get; set; }
        public string WorkName { get; set; }
        public string DevSN { get; set; }
    }
}
