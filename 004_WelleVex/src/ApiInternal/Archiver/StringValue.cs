/*
 * Wraps a single string in an object whose Value can be reassigned.
 */
namespace WelleVex.ApiInternal.Archiver
{
    public class StringValue
    {
        public StringValue(string s)
        {
            Value = s;
        }

        public string Value { get; set; }
    }
}
