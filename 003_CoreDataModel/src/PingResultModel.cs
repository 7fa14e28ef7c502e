/*
 * Ping result model adding a date-time, in text and long form, and a Guid.
 */
using System;

namespace Core.DataModel
{
    public class PingResultModel : BaseModel
    {
        public string DateTimeText { get; set; }

        public long DateTime { get; set; }

        public Guid Guid { get; set; }        
    }
}
