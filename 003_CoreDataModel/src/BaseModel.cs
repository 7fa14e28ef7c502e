/*
 * Base result model whose validity is simply the absence of an error message. Its implicit
 * conversions to and from bool let results be returned and tested as booleans.
 */
namespace Core.DataModel
{
    public class BaseModel
    {
        public bool IsValid
        {
            get
            {
                return ErrorMessage == null;
            }
        }

        public string ErrorMessage { get; set; }

        // To convert bool to BaseModel
        public static implicit operator BaseModel(bool value)
        {
            var baseModel = new BaseModel();
            // False becomes an empty, non-null message, so IsValid is false even without error
            // text.
            baseModel.ErrorMessage = value ? null : string.Empty;

            return baseModel;
        }
        public static implicit operator bool(BaseModel value)
        {
            // A null model converts to false.
            return value != null && value.IsValid;
        }



        public object ShallowCopy()
        {
            return this.MemberwiseClone();
        }
    }
}
