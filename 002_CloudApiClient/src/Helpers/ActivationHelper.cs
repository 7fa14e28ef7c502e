/*
 * Reads and writes the encrypted licence files kept beside the executing assembly, and turns
 * activation results into messages for the user. Access codes and activation results go through
 * CipherHelper. A message is found by reflection: the enum value's name is used as the name of a
 * public static field on a message class, and Unknown is the fallback.
 */
using System;
using System.IO;
using System.Reflection;
using Newtonsoft.Json;
using WelleVex.ApiInternal.Activation;
using WelleVex.ApiInternal.Archiver;

namespace CloudApiClient.Helpers
{
    public static class ActivationHelper
    {
        /// <summary>
        /// The access code saved by LicenseManager beside the assembly, decrypted; null when none is saved.
        /// </summary>
        public static string ReadAccessCode()
        {
            string path = LocalFilePath(Consts.LocalFileName.AccessFile);
            return File.Exists(path) ? CipherHelper.Decrypt(File.ReadAllBytes(path)) : null;
        }

        public static byte[] EncryptAccessCode(string accessCode)
        {
            return CipherHelper.Encrypt(accessCode);
        }

        public static byte[] ActivationResultToFile(ActivationResultModel model)
        {
            return CipherHelper.Encrypt(JsonConvert.SerializeObject(model));
        }

        public static string GetActivationResultMessage(ActivationResultModel model)
        {
            if (model == null)
            {
                return Consts.ActionMessage.NoActivationForHardwareIdentifier;
            }

            // A Result of LoginFailed, for example, reads the field
            // Consts.ActionMessage.LoginFailed. A name with no matching field gives the Unknown
            // message.
            return MessageNamed(typeof(Consts.ActionMessage), model.Result.ToString()) ?? Consts.ActionMessage.Unknown;
        }

        public static string GetArchiverActivationResultMessage(ArchiverLicenseActivationResult result)
        {
            return MessageNamed(typeof(Consts.ArchiverActivationMessage), result.ToString()) ?? Consts.ArchiverActivationMessage.Unknown;
        }

        public static string GetComputerName()
        {
            return Environment.MachineName;
        }

        internal static string LocalFilePath(string fileName)
        {
            // The folder of the executing assembly, not the working directory, so the files are
            // found whatever directory the process starts in.
            return Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), fileName);
        }

        private static string MessageNamed(Type messages, string name)
        {
            FieldInfo field = messages.GetField(name, BindingFlags.Public | BindingFlags.Static);
            return field == null ? null : (string)field.GetValue(null);
        }
    }
}
