/*
 * String constants naming the four CRUD operation modes, each equal to its own name.
 */
namespace APPBASE.Helpers
{
    public class hlpFlags_CRUDOption
    {
        public const string CREATE = "CREATE";
        public const string UPDATE = "UPDATE";
        public const string DELETE = "DELETE";
        public const string VIEW = "VIEW";
    }
}
