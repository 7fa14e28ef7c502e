/*
 * Wraps a long in a BaseModel-derived object, with implicit conversions to and from long and long?
 * so callers can assign either form directly.
 */
namespace Core.DataModel
{
    public class LongResultModel : BaseModel
    {
        public long Result { get; set; }

        public static implicit operator LongResultModel(long value)
        {
            LongResultModel returnValue = new LongResultModel();
            returnValue.Result = value;
            return returnValue;
        }

        /// <summary>
        /// A null long? gives Result 0, not a null model; a null model likewise converts back to 0.
        /// </summary>
        public static implicit operator LongResultModel(long? value)
        {
            LongResultModel returnValue = new LongResultModel();
            returnValue.Result = value.GetValueOrDefault();
            return returnValue;
        }
        
        public static implicit operator long(LongResultModel value)
        {
            return (value == null) ? 0 : value.Result;
        }
    }
}
