/*
 * User record held per device (DevSN). Pri, Passwd, Grp and TZ are text, Verify and Disable ints,
 * and StartTime and EndTime text rather than dates. AccessLevelID is an int reference.
 */
using System;

namespace Model
{
    public class UserInfoModel
    {
        public int ID { get; set; }
        public string PIN { get; set; }
        public string UserName { get; set; }
        public string Pri { get; set; }
        public string Passwd { get; set; }
        public string IDCard { get; set; }
        public string Grp { get; set; }
        public string TZ { get; set; }
        public int Verify { get; set; }
        public int Disable { get; set; }
        public string StartTime { get; set; }
        public string EndTime { get; set; }
        public int AccessLevelID { get; set; }
        public string DevSN { get; set; }
    }
}
