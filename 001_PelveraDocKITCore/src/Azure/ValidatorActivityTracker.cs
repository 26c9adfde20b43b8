namespace Pelvera.DocKIT.Core.Azure.Validation
{
    /// <summary>
    /// The activity tracker a validator hands to the clients of a pool; the validation run
    /// reads no member of it.
    /// </summary>
    public class ValidatorActivityTracker
    {
    }
}
