/*
 * An empty base class that entity models such as Country inherit from.
 */
namespace APPBASE.Models
{
    public class CRUD
    {
    }
}
