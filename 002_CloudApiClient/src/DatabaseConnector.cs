/*
 * Hands out a new ArchiverLibraryMock on every call, with no caching.
 */
namespace CloudApiClient
{
    public static class DatabaseConnector
    {
        public static ArchiverLibraryMock Create()
        {
            return new ArchiverLibraryMock();
        }
    }
}
