/*
 * Describes one stored file by id, name, byte length as a long and creation date.
 */
using System;

namespace WelleVex.ApiInternal.Archiver
{
    public class StorageFileModel
    {
        public int Id { get; set; }
        public string FileName { get; set; }
        public long BytesLength { get; set; }
        public DateTime CreationDate { get; set; }
    }
}
