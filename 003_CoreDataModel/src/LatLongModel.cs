/*
 * Holds a latitude/longitude pair plus an HDOP integer, with constructors for an empty point, a
 * position only, or a position with HDOP.
 */
namespace Core.DataModel
{
    public class LatLongModel : BaseModel
    {
        public LatLongModel()
        {

        }

        /// <summary>
        /// HDOP stays 0 here.
        /// </summary>
        public LatLongModel(double lat, double lng)
        {
            this.Latitude = lat;
            this.Longitude = lng;
        }

        public LatLongModel(double lat, double lng, int hdop)
        {
            this.Latitude = lat;
            this.Longitude = lng;
            this.HDOP = hdop;
        }

        public double Latitude { get; set; }
        public double Longitude { get; set; }
        public int HDOP { get; set; }
    }
}
