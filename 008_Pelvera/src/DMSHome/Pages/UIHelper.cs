using System;
using System.Windows;
using System.Windows.Media;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;

namespace DMSHome.Pages
{
    /// <summary>
    /// A static helper class used to find a parent for a given dependency object
    /// </summary>
    public static class UIHelper
    {
        /// <summary>
        /// Method to find visual parent
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="child"></param>
        /// <returns></returns>
        public static T FindVisualParent<T>(DependencyObject child) where T : DependencyObject
        {
            // Get parent item
            DependencyObject parentObject = System.Windows.Media.VisualTreeHelper.GetParent(child);

            // We've reached the end of the tree
            if (parentObject == null)
                return null;

            // Check if the parent matches the type we're looking for
            T parent = parentObject as T;

            // The search starts from the parent, so the child itself is never returned, and
            // subclasses of T match. The child must not be null. Recursion goes as deep as the
            // tree.
            if (parent != null)
                return parent;
            else
                return FindVisualParent<T>(parentObject);
        }

        /// <summary>
        /// Method to find child element
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="parent"></param>
        /// <param name="childName"></param>
        /// <returns></returns>
        public static T FindChild<T>(DependencyObject parent, string childName)
       where T : DependencyObject
        {
            // Confirm parent and childName are valid. 
            T foundChild = null;
            try
            {
                if (parent == null) return null;

                int childrenCount = System.Windows.Media.VisualTreeHelper.GetChildrenCount(parent);
                for (int i = 0; i < childrenCount; i++)
                {
                    var child = System.Windows.Media.VisualTreeHelper.GetChild(parent, i);
                    // If the child is not of the request child type child
                    T childType = child as T;
                    // Children not of type T are searched recursively, depth-first.
                    if (childType == null)
                    {
                        foundChild = UIHelper.FindChild<T>(child, childName);

                        if (foundChild != null) break;
                    }
                    else if (!string.IsNullOrEmpty(childName))
                    {
                        // A T whose name differs is not returned, but everything below it is searched.
                        var frameworkElement = child as FrameworkElement;
                        // If the child's name is set for search
                        if (frameworkElement != null && frameworkElement.Name == childName)
                        {
                            // if the child's name is of the request name
                            foundChild = (T)child;
                            break;
                        }

                        foundChild = UIHelper.FindChild<T>(child, childName);

                        if (foundChild != null) break;
                    }
                    else
                    {
                        // child element found.
                        foundChild = (T)child;
                        // With no name given, the first T found depth-first is returned.
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the message is logged, and the result found before the failure, usually
                // null, is returned.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Digital Health Dashboard", "Failed to Find the Child", ex.Message);
            }
            return foundChild;

        }

        /// <summary>
        /// Method to find logical parent
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="obj"></param>
        /// <returns></returns>
        public static T FindLogicalParent<T>(DependencyObject obj) where T : DependencyObject
        {
            // Starts with the object itself and follows the logical tree. Subclasses match, and
            // template parts with no logical parent end the walk with null.
            for (DependencyObject parent = obj; parent != null; parent = System.Windows.LogicalTreeHelper.GetParent(parent))
            {
                if (parent is T t)
                    return t;
            }

            return null;
        }
    }
}
