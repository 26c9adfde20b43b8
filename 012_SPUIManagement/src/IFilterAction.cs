/*
 * Declares one callback that removes an element by uid and element type.
 */
namespace SPUIManagement
{
    public interface IFilterAction
    {
        void Remove(string uid, string elementType);
    }
}
