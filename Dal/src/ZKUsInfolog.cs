/*
 * Holds one user information record: integer date and time, plus name, privilege, password, card,
 * group and time zone as strings.
 */
namespace Dal
{
    public struct ZKUsInfolog
    {
        public int LogDate;
        public int logtime;
        public string User_IDUserInfoID;
        public string UserInfoNum1_Name;
        public string UserInfoNum2_Privilege;
        public string UserInfoNum3_Password;
        public string UserInfoNum4_Card;
        public string UserInfoNum5_Group;
        public string UserInfoNum6_TimeZone;
    }
}
