/*
 * Wraps a sequence so that an exception of exactly the given type, thrown while advancing, is
 * swallowed and the advance is retried; any other exception, including subclasses of that type, is
 * rethrown.
 */
namespace DockitMigrator.View.Planner
{
	using System;
	using System.Collections.Generic;

	public static class ExceptionExtensions
	{
		public static IEnumerable<TIn> Catch<TIn>(this IEnumerable<TIn> source, Type exceptionType)
		{
			using (var mappings = source.GetEnumerator())
			{
				while (true)
				{
					bool next;
					while (true)
					{
						next = false;

						try
						{
							next = mappings.MoveNext();
							break;
						}
						catch (Exception ex)
						{
							if (ex.GetType() != exceptionType)
							{
								throw;
							}
						}
					}

					if (next)
					{
						yield return mappings.Current;

						continue;
					}

					break;
				}
			}
		}
	}
}
