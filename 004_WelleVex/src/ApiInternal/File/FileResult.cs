/*
 * Pairs a success flag with an exception; these start as false and null.
 */
using System;

namespace WelleVex.ApiInternal.File
{
    public class FileResult
    {
        public bool IsSuccess { get; set; }

        public Exception Exception { get; set; }
    }
}
