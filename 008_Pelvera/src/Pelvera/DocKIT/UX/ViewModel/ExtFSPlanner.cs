/*
 * Defines three two-state stage enums, a source and target environment enum, a read-only
 * notification record, and a SafeWalk extension that keeps enumerating past exceptions thrown
 * while advancing.
 */
using System;
using System.Collections.Generic;

namespace Pelvera.DocKIT.UX.ViewModel
{
	public enum ScanStages
	{
		NotStarted,
		Completed
	}

	public enum PrepareStages
	{
		NotStarted,
		Completed
	}

	public enum MigrationStages
	{
		NotStarted,
		Completed
	}
}

namespace DockitMigrator.View.Planner
{ 
public enum MigrationEnvironmentTypes
{
	Source,
	Target
}

public class NotificationItem
{
	#region Members

	// Track the source Index.
	private string _sourceIndex = string.Empty;

	// Track the source Path.
	private string _sourcePath = string.Empty;

	// Track the destination.
	private string _destination = string.Empty;

	// Track the Remarks
	private string _remarks = string.Empty;

	// Track the errorIndex
	private string _errorIndex = string.Empty;

	#endregion

	#region Constructor

	/// <summary>
	/// SourceIndex and Remarks are never assigned and have no setters, so they always stay empty.
	/// </summary>
	public NotificationItem(string source, string destination, string errorIndex)
	{
		_sourcePath = source;

		_destination = destination;

		_errorIndex = errorIndex;
	}

	#endregion

	#region Public Properties

	public string SourceIndex
	{
		get { return _sourceIndex; }
	}

	public string SourcePath
	{
		get { return _sourcePath; }
	}

	public string Destination
	{
		get { return _destination; }
	}

	public string ErrorIndex
	{
		get { return _errorIndex; }
	}

	public string Remarks
	{
		get { return _remarks; }
	}

	#endregion
}

    public static class ExtFSPlanner
    {
        /// <summary>
        /// Unlike Catch, this swallows any exception type. For example, a source that yields 1,
        /// throws, then yields 2 produces 1 and 2, while two throws in a row end the walk quietly.
        /// </summary>
        public static IEnumerable<T> SafeWalk<T>(this IEnumerable<T> source)
        {
            var e = source.GetEnumerator();
            // Starts as false rather than null, so a throw on the very first MoveNext is retried
            // once instead of ending the walk.
            bool? moveNext = false;
            // A throwing MoveNext leaves moveNext null, so the loop tries again; it ends when
            // MoveNext returns false or throws twice in a row.
            while (true)
            {
                try
                {
                    moveNext = e.MoveNext();
                }
                catch
                {
                    if (moveNext == null)
                    {
                        break;
                    }
                    moveNext = null;
                }

                if (moveNext == true)
                {
                    yield return e.Current;
                    continue;
                }

                if (moveNext == false)
                {
                    break;
                }
            }
        }
    }
}
