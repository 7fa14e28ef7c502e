/*
 * Pairs a user id with an archiver plan id as plain settable data, with no checks.
 */
namespace WelleVex.ApiInternal.Archiver
{
    public class UserArchiverPlanModel
    {
        /// <summary>
        /// Both ids default to 0 until set.
        /// </summary>
        private long _UserId;
        private int _ArchiverPlanId;

        public long UserId
        {
            get { return _UserId; }
            set { _UserId = value; }
        }

        public int ArchiverPlanId
        {
            get { return _ArchiverPlanId; }
            set { _ArchiverPlanId = value; }
        }
    }
}
