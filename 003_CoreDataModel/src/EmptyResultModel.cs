/*
 * Supplies a BaseModel with no payload; each read of Result builds a fresh instance.
 */
namespace Core.DataModel
{
    public class EmptyResultModel : BaseModel
    {
        public static EmptyResultModel Result
        {
            get
            {
                return new EmptyResultModel();
            }
        }
    }
}
