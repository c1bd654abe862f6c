/*
 * Holiday row; StartDay and EndDay are kept as text, Type and Loop as ints.
 */
using System;

namespace Model
{
    public class HolidayModel
    {
        public int ID { get; set; }
        public string Name { get; set; }
        public string StartDay { get; set; }
        public string EndDay { get; set; }
        public int Type { get; set; }
        public int Loop { get; set; }
    }
}
