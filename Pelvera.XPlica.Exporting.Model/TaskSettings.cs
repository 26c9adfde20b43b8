namespace Pelvera.XPlica.Exporting.Model
{
    public class TaskSettings { }
}
