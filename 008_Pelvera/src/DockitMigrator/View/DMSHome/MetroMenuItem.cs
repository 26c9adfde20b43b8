#region Using Directives

using System;
using System.ComponentModel;
using System.Windows.Media;
using Pelvera.Windows.Application.Logging;
using static Pelvera.Windows.Application.Logging.ErrorLog;

#endregion Using Directives

namespace DockitMigrator.View.DMSHome
{
    /// <summary>
    /// Represents an item of the metro menu.
    /// </summary>
    public class MetroMenuItem : INotifyPropertyChanged
    {
        #region Private Members

        private Geometry image;
        private string title;
        private Geometry indicatorImage;
        /// <summary>
        /// Every item starts with an orange indicator because the constructor takes no colour; only
        /// the IndicatorColor setter changes it.
        /// </summary>
        private Brush indicatorColor = Brushes.Orange;

        #endregion

        #region Public Properties

        /// <summary>
        /// Gets or sets the Title.
        /// </summary>
        public string Title
        {

            // Title and Image raise no change event, so a bound screen does not pick up later
            // changes to them.
            get { return title; }
            set
            {
                title = value;
            }
        }

        /// <summary>
        /// Gets or sets the Image.
        /// </summary>
        public Geometry Image
        {
            get { return image; }
            set
            {
                image = value;
            }
        }

        /// <summary>
        /// Gets or sets the Indicator.
        /// </summary>
        public Geometry Indicator
        {
            get { return indicatorImage; }
            set
            {
                indicatorImage = value;
                // The field is stored before the event is raised, so handlers reading back see the
                // new indicator.
                NotifyPropertyChanged("IndicatorVisibility");
            }
        }

        /// <summary>
        /// Gets or sets the IndicatorColor.
        /// </summary>
        public Brush IndicatorColor
        {
            get { return indicatorColor; }
            set
            {
                indicatorColor = value;
                NotifyPropertyChanged("IndicatorColor");
            }
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Creates Instance for MetroMenuItem.
        /// </summary>
        public MetroMenuItem(string title, Geometry image, Geometry indicator)
        {
            try
            {
                this.image = image;
                this.indicatorImage = indicator;
                this.title = title;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MetroMenuItemStr.MetroMenuItem, MetroMenuItemStr.MenuItemPublic, ex.Message);
            }
        }
        /// <summary>
        /// Creates an item whose indicator is given as path data; an empty text means no indicator.
        /// </summary>
        public MetroMenuItem(string title, Geometry image, string indicator)
            : this(title, image, string.IsNullOrEmpty(indicator) ? null : Geometry.Parse(indicator))
        {
        }
        public event PropertyChangedEventHandler PropertyChanged;
        private void NotifyPropertyChanged(String propertyName)
        {
            try
            {
                // With no subscribers nothing is raised.
                if (PropertyChanged != null)
                {
                    PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
                }
            }
            catch (Exception ex)
            {
                // A handler's exception is logged and swallowed, so the setter still completes
                // with the new value kept.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MetroMenuItemStr.MetroMenuItem, MetroMenuItemStr.NotifyPropertyChanged, ex.Message);
            }
        }

        #endregion
    }
}
