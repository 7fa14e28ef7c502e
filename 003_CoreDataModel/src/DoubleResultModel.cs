/*
 * Wraps a double in a BaseModel-derived object, with implicit conversions to and from double and
 * double? so callers can assign either form directly.
 */
namespace Core.DataModel
{
    public class DoubleResultModel : BaseModel
    {
        public double Result { get; set; }

        public static implicit operator DoubleResultModel(double value)
        {
            DoubleResultModel returnValue = new DoubleResultModel();
            returnValue.Result = value;
            return returnValue;
        }

        /// <summary>
        /// A null double? gives a model whose Result is 0, not a null model; a null model likewise
        /// converts back to 0.
        /// </summary>
        public static implicit operator DoubleResultModel(double? value)
        {
            DoubleResultModel returnValue = new DoubleResultModel();
            returnValue.Result = value.GetValueOrDefault();
            return returnValue;
        }

        public static implicit operator double(DoubleResultModel value)
        {
            return (value == null) ? 0 : value.Result;
        }
    }
}
