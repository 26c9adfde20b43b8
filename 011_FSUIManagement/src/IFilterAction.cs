/*
 * Contract for removing an element identified by uid and element type.
 */
namespace FSUIManagement
{
    public interface IFilterAction
    {
        void Remove(string uid, string elementType);
    }
}
