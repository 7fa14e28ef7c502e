using System.IO;
using Newtonsoft.Json;
using WelleVex.ApiInternal.Activation;

namespace CloudApiClient.Helpers
{
    public static class GetActivationOffline
    {
        /// <summary>
        /// The offline licence model saved beside the assembly; null when there is none. A damaged file
        /// throws CryptographicException.
        /// </summary>
        public static ActivationResultModel CheckActivationOffline()
        {
            string path = ActivationHelper.LocalFilePath(Consts.LocalFileName.ActivationResultFile);
            if (!File.Exists(path))
            {
                return null;
            }

            return JsonConvert.DeserializeObject<ActivationResultModel>(CipherHelper.Decrypt(File.ReadAllBytes(path)));
        }
    }
}
