/*
 * Access level row linking a Name to a TimeZoneID and a DoorID.
 */
using System;

namespace Model
{
    public class AccessLevelModel
    {
        public int ID { get; set; }
        public string Name { get; set; }
        public int TimeZoneID { get; set; }
        public int DoorID { get; set; }
    }
}
