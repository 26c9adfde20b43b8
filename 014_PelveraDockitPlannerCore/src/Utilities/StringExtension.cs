/*
 * Helpers for building quoted text, joining log-style messages and mapping enum values to and from
 * their Description attributes; each method is a standalone extension with no shared state.
 */
namespace Pelvera.Dockit.Planner.Core.Utilities
{
    using System;
    using System.ComponentModel;
    using System.Reflection;

    public static class StringExtension
    {
        /// <summary>
        /// Wraps the text in single quotes and doubles each embedded single quote, so it's becomes
        /// 'it''s'.
        /// </summary>
        internal static string Quoted(this string text)
        {
            return string.Format(@"'{0}'", text.Replace(@"'", @"''"));
        }

        internal static string DoubleQuoted(this string text)
        {
            // Uses the same scheme with double quotes, so a"b becomes "a""b".
            return string.Format(@"""{0}""", text.Replace(@"""", @""""""));
        }

        internal static string EscapeDoubleQuote(this string text)
        {
            return text.Replace(@"""", @"""""");
        }

        internal static string AppendMessage(this string message, string newMessage)
        {
            if (string.IsNullOrWhiteSpace(message))
            {
                return newMessage;
            }

            if (string.IsNullOrWhiteSpace(newMessage))
            {
                return message;
            }

            // A message ending in an ellipsis is continued on the same line after a space;
            // otherwise the new message starts on a new line.
            if (message.EndsWith("..."))
            {
                return string.Format(@"{0} {1}", message, newMessage);
            }
            else
            {
                return string.Format(@"{0}{1}{2}", message, Environment.NewLine, newMessage);
            }
        }

        public static string DescriptionValue<T>(this T source)
        {
            // Looks up the field named by the value's ToString text and takes its first
            // Description, falling back to that text.
            DescriptionAttribute[] attributes = (DescriptionAttribute[])source.GetType().GetField(source.ToString()).GetCustomAttributes(typeof(DescriptionAttribute), false);

            if (attributes != null && attributes.Length > 0)
            {
                return attributes[0].Description;
            }
            else
            {
                return source.ToString();
            }
        }

        public static T GetValueFromDescription<T>(this string description)
        {
            var type = typeof(T);

            if (!type.IsEnum)
            {
                throw new InvalidOperationException();
            }

            // A field with a Description matches only on that description, and one without matches
            // on its name; no match returns default(T), the enum's zero value.
            foreach (var field in type.GetFields())
            {
                if (Attribute.GetCustomAttribute(field, typeof(DescriptionAttribute)) is DescriptionAttribute attribute)
                {
                    if (attribute.Description == description)
                    {
                        return (T)field.GetValue(null);
                    }
                }
                else
                {
                    if (field.Name == description)
                    {
                        return (T)field.GetValue(null);
                    }
                }
            }

            return default(T);
        }
    }
}
