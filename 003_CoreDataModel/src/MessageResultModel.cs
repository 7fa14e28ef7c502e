/*
 * Result model that carries a message and converts implicitly from and to string.
 */
namespace Core.DataModel
{
    /// <summary>
    /// 메시지 및 결과를 리턴하는 모델
    /// </summary>
    public class MessageResultModel : BaseModel
    {
        public string Message { get; set; }
        public static implicit operator MessageResultModel(string value)
        {
            var modelBase = new MessageResultModel();
            // Only Message is set and ErrorMessage stays null, so the result counts as valid.
            modelBase.Message = value;

            return modelBase;
        }
        public static implicit operator string(MessageResultModel value)
        {
            // A null model yields null.
            return value?.Message;
        }
    }
}
