/*
 * Holds a WPF color together with a display name, as the items of the color picker and the
 * categories grid. Both properties can be changed.
 */
using System.Windows.Media;

namespace SPUIManagement.Dialogs
{
    public class ColorInfo
    {
        Color _color;
        string _name;

        public ColorInfo(Color color, string name)
        {
            _color = color;
            _name = name;
        }

        public Color Color
        {
            get { return _color; }
            set { _color = value; }
        }

        public string Name
        {
            get { return _name; }
            set { _name = value; }
        }
    }
}
