/*
 * Time zone row holding a fixed grid of text values besides ID and Name. There are seven day
 * groups, day1 to day7, and three holiday groups, holiday1 to holiday3. Each group has three
 * pairs, s1/e1, s2/e2 and s3/e3, giving 60 string properties in all. No format is enforced here;
 * whatever text is stored is passed through unchanged, and unset properties stay null.
 */
using System;

namespace Model
{
    public class TimeZoneModel
    {
        public int ID { get; set; }
        public string Name { get; set; }
        /// <summary>
        /// The six properties of one group repeat in the same order, s1, e1, s2, e2, s3, e3, so
        /// day2s1 follows day1e3 and every group lines up the same way.
        /// </summary>
        public string day1s1 { get; set; }
        public string day1e1 { get; set; }
        public string day1s2 { get; set; }
        public string day1e2 { get; set; }
        public string day1s3 { get; set; }
        public string day1e3 { get; set; }
        public string day2s1 { get; set; }
        public string day2e1 { get; set; }
        public string day2s2 { get; set; }
        public string day2e2 { get; set; }
        public string day2s3 { get; set; }
        public string day2e3 { get; set; }
        public string day3s1 { get; set; }
        public string day3e1 { get; set; }
        public string day3s2 { get; set; }
        public string day3e2 { get; set; }
        public string day3s3 { get; set; }
        public string day3e3 { get; set; }
        public string day4s1 { get; set; }
        public string day4e1 { get; set; }
        public string day4s2 { get; set; }
        public string day4e2 { get; set; }
        public string day4s3 { get; set; }
        public string day4e3 { get; set; }
        public string day5s1 { get; set; }
        public string day5e1 { get; set; }
        public string day5s2 { get; set; }
        public string day5e2 { get; set; }
        public string day5s3 { get; set; }
        public string day5e3 { get; set; }
        public string day6s1 { get; set; }
        public string day6e1 { get; set; }
        public string day6s2 { get; set; }
        public string day6e2 { get; set; }
        public string day6s3 { get; set; }
        public string day6e3 { get; set; }
        public string day7s1 { get; set; }
        public string day7e1 { get; set; }
        public string day7s2 { get; set; }
        public string day7e2 { get; set; }
        public string day7s3 { get; set; }
        public string day7e3 { get; set; }
        /// <summary>
        /// The holiday groups follow the same six-property pattern as the day groups, just three of
        /// them instead of seven.
        /// </summary>
        public string holiday1s1 { get; set; }
        public string holiday1e1 { get; set; }
        public string holiday1s2 { get; set; }
        public string holiday1e2 { get; set; }
        public string holiday1s3 { get; set; }
        public string holiday1e3 { get; set; }
        public string holiday2s1 { get; set; }
        public string holiday2e1 { get; set; }
        public string holiday2s2 { get; set; }
        public string holiday2e2 { get; set; }
        public string holiday2s3 { get; set; }
        public string holiday2e3 { get; set; }
        public string holiday3s1 { get; set; }
        public string holiday3e1 { get; set; }
        public string holiday3s2 { get; set; }
        public string holiday3e2 { get; set; }
        public string holiday3s3 { get; set; }
        public string holiday3e3 { get; set; }
    }
}
