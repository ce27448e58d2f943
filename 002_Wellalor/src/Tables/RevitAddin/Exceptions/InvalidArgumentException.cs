/*
 * An ArgumentException subtype for the Tables add-in, built from a message.
 */
namespace Wellalor.Tables.Exceptions
{
    public class InvalidArgumentException : System.ArgumentException
    {
        public InvalidArgumentException(string message) : base(message)
        {
        }
    }
}
