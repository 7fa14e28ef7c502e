using System.Threading;
using System.Windows.Forms;

namespace CloudApiClient.Helpers
{
    public class WinformsAsyncHelper
    {
        public delegate void Action();

        /// <summary>
        /// Runs work on a worker thread, then done on the owner's UI thread.
        /// </summary>
        public static void ExecuteAsync(Control owner, Action work, Action done)
        {
            ThreadPool.QueueUserWorkItem(state =>
            {
                work();
                owner.BeginInvoke(done);
            });
        }
    }
}
