/*
 * Latitude and longitude pair whose own validity flag is fixed by the constructor, separate from
 * BaseModel.
 */
namespace Core.DataModel
{
    public class PositionModel
    {
        public PositionModel(bool isValid)
        {
            IsValid = isValid;
        }

        public bool IsValid { get; set; }

        public double Latitude { get; set; }

        public double Longitude { get; set; }
    }
}
