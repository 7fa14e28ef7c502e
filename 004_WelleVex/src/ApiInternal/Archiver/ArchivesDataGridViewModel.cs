/*
 * One row for a stored archive, where BytesLength is a string and not the long used in
 * StorageFileModel.
 */
using System;

namespace WelleVex.ApiInternal.Archiver
{
    public class ArchivesDataGridViewModel
    {
        public int Id { get; set; }
        public string Filename { get; set; }
        public string BytesLength { get; set; }
        public DateTime CreationDate { get; set; }
    }
}
