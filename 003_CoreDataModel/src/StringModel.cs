/*
 * Result model that wraps one string value and converts implicitly from and to string.
 */
namespace Core.DataModel
{
    public class StringModel : BaseModel
    {
        public string Value { get; set; }
        public static implicit operator StringModel(string value)
        {
            var modelBase = new StringModel();
            // ErrorMessage is left null, so the new model counts as valid.
            modelBase.Value = value;

            return modelBase;
        }
        public static implicit operator string(StringModel value)
        {
            return value?.Value;
        }
    }
}
