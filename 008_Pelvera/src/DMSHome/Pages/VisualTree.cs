/*
 * Searches the WPF visual tree: GetDescendantByType goes down depth-first for the first element of
 * an exact type, and GetParent and VisualUpwardSearch climb parent links from a starting element.
 * The first two catch any exception, write it to the error log and return null. VisualUpwardSearch
 * lets exceptions reach the caller.
 */
using System;
using System.Windows;
using System.Windows.Media;
using System.Windows.Controls;

namespace DMSHome.Pages
{
    public static class VisualTree
    {
        #region Methods

        /// <summary>
        /// Method to get descendent by type
        /// </summary>
        /// <param name="element"></param>
        /// <param name="Type"></param>
        /// <returns></returns>
        public static Visual GetDescendantByType(Visual element, Type type)
        {
            // Stays null unless a child's search succeeds, so a failure at this level returns
            // null.
            Visual resultElement = null;

            try
            {
                if (element == null)
                {
                    return null;
                }
                // Matching is on the exact runtime type, so subclasses of the requested type are
                // skipped; the start element itself can be the match.
                if (element.GetType() == type)
                {
                    return element;
                }

                // Applying the template first creates the template's children, so elements inside
                // a control not yet rendered can still be found.
                if (element is FrameworkElement)
                    (element as FrameworkElement).ApplyTemplate();

                // search recurcively
                for (int i = 0; i < VisualTreeHelper.GetChildrenCount(element); i++)
                {
                    // A child that is not a Visual, such as a Visual3D, becomes null, and its
                    // branch returns nothing.
                    resultElement = GetDescendantByType(VisualTreeHelper.GetChild(element, i) as Visual, type);
                    if (resultElement != null)
                        break;
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Digital Health Dashboard", "Failed to Get Descendent", ex.Message);
            }

            return resultElement;
        }

        /// <summary>
        /// Method to get parent of passed element
        /// </summary>
        /// <param name="child"></param>
        /// <param name="parentType"></param>
        /// <returns></returns>
        public static object GetParent(object child, Type parentType)
        {
            DependencyObject depObj = child as DependencyObject;
            try
            {

                while (depObj != null)
                {
                    // Again an exact type match, and the start object is checked before any
                    // parent.
                    if (depObj.GetType() == parentType)
                    {
                        return depObj;
                    }

                    // Walks visual parents only; a non-visual object such as a Run makes
                    // VisualTreeHelper throw, which ends in the catch with null.
                    depObj = VisualTreeHelper.GetParent(depObj);
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Digital Health Dashboard", "Failed to Get Parent", ex.Message);
            }
            return null;
        }

        /// <summary>
        /// Method to get VusualUpWardSearch of passed elements
        /// </summary>
        /// <param name="source"></param>
        /// <returns></returns>
        public static TreeViewItem VisualUpwardSearch(DependencyObject source)
        {
            // Unlike GetParent this uses is, so a subclass of TreeViewItem counts, and the source
            // itself is returned if it qualifies. With no TreeViewItem above it, the loop ends at
            // the root and the result is null.
            while (source != null && !(source is TreeViewItem))
                source = VisualTreeHelper.GetParent(source);

            return source as TreeViewItem;
        }

        #endregion

    }
}
