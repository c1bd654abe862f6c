/*
 * Command row for a device by DevSN; its three DateTime fields are non-nullable, so unset ones
 * read DateTime.MinValue.
 */
using System;

namespace Model
{
    public class DeviceCmdModel
    {
        public int ID { get; set; }
        public string DevSN { get; set; }
        public string Content { get; set; }
        public DateTime CommitTime { get; set; }
        public DateTime TransTime { get; set; }
        public DateTime ResponseTime { get; set; }
        public string ReturnValue { get; set; }
    }
}
