namespace Pelvera.FSMetaX
{
    /// <summary>
    /// One row of the details list: a property name and the group it is shown under.
    /// </summary>
    public class User
    {
        public string Name { get; set; }
        public string Group { get; set; }
        public User() { }

    }
}
