/*
 * Passes each time-zone request to one TimeZoneDal instance, giving it the database name on every
 * call and returning its result unchanged. The one exception is GetByName, whose raw count is
 * converted to an int before it is returned.
 */
using System.Data;
using Dal;
using Model;

namespace BLL
{
    /// <summary>
    /// Business layer of the time-zone screen over Dal.TimeZoneDal.
    /// </summary>
    public class TimeZoneBll
    {
        private TimeZoneDal _dal = new TimeZoneDal();

        public DataTable GetDefault(string dbname)
        {
            return _dal.GetDefault(dbname);
        }

        public DataTable GetNameList(string dbname)
        {
            return _dal.GetNameList(dbname);
        }

        /// <summary>
        /// The number of time zones with this name.
        /// </summary>
        public int GetByName(string dbname, string name)
        {
            // 0 is passed as the fallback value, so a result that does not convert reads as zero
            // matching names.
            return Utils.Tools.TryConvertToInt32(_dal.GetByName(dbname, name), 0);
        }

        public DataTable GetByID(string dbname, int ID)
        {
            return _dal.GetByID(dbname, ID);
        }

        public int Add(string dbname, TimeZoneModel model)
        {
            return _dal.Add(dbname, model);
        }

        public int Update(string dbname, TimeZoneModel model)
        {
            return _dal.Update(dbname, model);
        }

        public int Delete(string dbname, int ID)
        {
            return _dal.Delete(dbname, ID);
        }
    }
}
