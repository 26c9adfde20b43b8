/*
 * Holds a WPF Color and a display name that can both be changed, and is used both as a color combo
 * entry and as a category row. The name-only constructor leaves Color at its default, with all
 * four channels zero.
 */
using System.Windows.Media;

namespace FSUIManagement.Dialogs
{
    public class ColorInfo
    {
        private Color _color;

        private string _name;

        public ColorInfo(Color color, string name)
        {
            _color = color;
            _name = name;
        }

        public ColorInfo(string name)
        {
            _name = name;
        }

        public Color Color
        {
            get
            {
                return _color;

            }
            set
            {
                _color = value;
            }
        }


        public string Name
        {
            get
            {
                return _name;
            }

            set
            {
                _name = value;
            }
        }

    }  
}
