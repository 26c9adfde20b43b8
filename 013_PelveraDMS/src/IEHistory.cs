/*
 * Reads the source URLs of entries in the WinINet URL cache through P/Invoke and returns them as a
 * list without duplicates. GetHistory first opens a cache-group search and then walks the cache
 * entries one by one into a single unmanaged buffer. It learns the buffer size from a first call
 * that passes no buffer, and it grows the buffer whenever a later call reports that it needs more
 * room. When a ProcessStatusUpdater is supplied, GetHistory marks it cancellable and polls it
 * after each entry. FileTime2SystemTime turns a cache FILETIME into a local DateTime.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using Pelvera.Windows.Application.UI;

namespace Pelvera.DMS
{
    /// <summary>
    /// Every field except Type starts as an empty string rather than null.
    /// </summary>
    public class IEHistoryEntry // Class to represent an entry in internet explorer cache
    {
        public EntryType Type;
        public string SourceUrlName = "";
        public string LastAccessDate = "";
        public string HitRate = "";
        public string LastModifiedTime = "";
        public string LastSyncTime = "";
        public string UseCount = "";
        public string Url = "";
        public string Extension = "";
        public string HeaderInfo = "";
    }


    public class IEHistory
    {
        #region API Declarions
        /// <summary>
        /// Holds a 64-bit count of 100-nanosecond intervals, split into two 32-bit halves in the
        /// native field order.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        struct FILETIME
        {
            public int dwLowDateTime;
            public int dwHighDateTime;
        }

        /// <summary>
        /// Both kernel32 functions return nonzero on success.
        /// </summary>
        [DllImport("KERNEL32", SetLastError = true, CharSet = CharSet.Ansi, ExactSpelling = true)]
        private static extern int FileTimeToLocalFileTime(ref FILETIME lpFileTime, ref FILETIME lpLocalFileTime);

        [DllImport("KERNEL32", SetLastError = true, CharSet = CharSet.Ansi, ExactSpelling = true)]
        private static extern int FileTimeToSystemTime(ref FILETIME lpFileTime, ref SYSTEMTIME lpSystemTime);

        /// <summary>
        /// ERROR_NO_MORE_ITEMS (259) is the last-error code that marks the end of an enumeration;
        /// the loop tests for it after each fetch.
        /// </summary>
        const int CACHEGROUP_SEARCH_ALL = 0;
        const int ERROR_NO_MORE_ITEMS = 259;
        const int ERROR_CACHE_FIND_FAIL = 0;
        const int ERROR_CACHE_FIND_SUCCESS = 1;
        const int ERROR_FILE_NOT_FOUND = 2;
        const int ERROR_ACCESS_DENIED = 5;
        const int ERROR_INSUFFICIENT_BUFFER = 122;
        const int MAX_PATH = 260;
        const int MAX_CACHE_ENTRY_INFO_SIZE = 4096;
        const int LMEM_FIXED = 0;
        const int LMEM_ZEROINIT = 64;
        const int LPTR = (LMEM_FIXED + LMEM_ZEROINIT);
        const long NORMAL_CACHE_ENTRY = 0x00200001;
        const int EDITED_CACHE_ENTRY = 0x00000008;
        const int TRACK_OFFLINE_CACHE_ENTRY = 0x00000010;
        const int TRACK_ONLINE_CACHE_ENTRY = 0x00000020;
        const int STICKY_CACHE_ENTRY = 0x00000040;
        const int SPARSE_CACHE_ENTRY = 0x00010000;
        const int COOKIE_CACHE_ENTRY = 0x00100000;
        const int URLHISTORY_CACHE_ENTRY = 0x00200000;
        const long URLCACHE_FIND_DEFAULT_FILTER = 0x00300071;

        /// <summary>
        /// FileTimeToSystemTime fills these calendar fields, and FileTime2SystemTime treats a zero
        /// year as meaning no date.
        /// </summary>
        struct SYSTEMTIME
        {
            public short wYear;
            public short wMonth;
            public short wDayOfWeek;
            public short wDay;
            public short wHour;
            public short wMinute;
            public short wSecond;
            public short wMilliseconds;
        }

        /// <summary>
        /// The fixed offsets assume 4-byte pointers, so this layout matches the native ANSI
        /// structure only in a 32-bit process. dwReserved and dwExemptDelta share offset 76,
        /// mirroring the native union.
        /// </summary>
        [StructLayout(LayoutKind.Explicit, Size = 80)]
        struct INTERNET_CACHE_ENTRY_INFOA
        {
            [FieldOffset(0)]
            public uint dwStructSize;

            [FieldOffset(4)]
            public IntPtr lpszSourceUrlName;

            [FieldOffset(8)]
            public IntPtr lpszLocalFileName;

            [FieldOffset(12)]
            public uint CacheEntryType;

            [FieldOffset(16)]
            public uint dwUseCount;

            [FieldOffset(20)]
            public uint dwHitRate;

            [FieldOffset(24)]
            public uint dwSizeLow;

            [FieldOffset(28)]
            public uint dwSizeHigh;

            [FieldOffset(32)]
            public FILETIME LastModifiedTime;

            [FieldOffset(40)]
            public FILETIME ExpireTime;

            [FieldOffset(48)]
            public FILETIME LastAccessTime;


            [FieldOffset(56)]
            public FILETIME LastSyncTime;

            [FieldOffset(64)]
            public IntPtr lpHeaderInfo;

            [FieldOffset(68)]
            public uint dwHeaderInfoSize;

            [FieldOffset(72)]
            public IntPtr lpszFileExtension;

            [FieldOffset(76)]
            public uint dwReserved;

            [FieldOffset(76)]
            public uint dwExemptDelta;
        }

        [DllImport("wininet.dll", SetLastError = true, CharSet = CharSet.Auto,CallingConvention = CallingConvention.StdCall)]
        static extern bool FindNextUrlCacheGroup( IntPtr hFind, ref long lpGroupId, IntPtr lpReserved );

        [DllImport("wininet.dll", SetLastError = true, CharSet = CharSet.Auto,CallingConvention = CallingConvention.StdCall)]
        static extern bool DeleteUrlCacheGroup( long GroupId, int dwFlags, IntPtr lpReserved );

        [DllImport("wininet.dll", SetLastError = true, CharSet = CharSet.Auto,CallingConvention = CallingConvention.StdCall)]
        private static extern IntPtr FindFirstUrlCacheGroup( int dwFlags, int dwFilter,IntPtr lpSearchCondition, int dwSearchCondition, ref long lpGroupId, IntPtr lpReserved );

        /// <summary>
        /// The entry functions are bound to the ANSI exports, matching this ANSI structure and the
        /// PtrToStringAnsi reads. When the buffer is too small, the call fails and writes the
        /// required size into the size argument.
        /// </summary>
        [DllImport("wininet.dll", EntryPoint = "FindFirstUrlCacheEntryA", SetLastError=true, CharSet=CharSet.Auto, CallingConvention=CallingConvention.StdCall)]
        public static extern IntPtr FindFirstUrlCacheEntry([MarshalAs(UnmanagedType.LPStr)]string lpszUrlSearchPattern,  IntPtr lpFirstCacheEntryInfo,  [MarshalAs(UnmanagedType.U4)] ref int lpdwFirstCacheEntryInfoBufferSize);

        [DllImport("wininet.dll", EntryPoint = "FindNextUrlCacheEntryA", SetLastError = true, CharSet = CharSet.Auto, CallingConvention = CallingConvention.StdCall)]
        static extern bool FindNextUrlCacheEntry(IntPtr hFind, IntPtr lpNextCacheEntryInfo, ref int lpdwNextCacheEntryInfoBufferSize);

        [DllImport("wininet.dll", EntryPoint = "DeleteUrlCacheEntryA", SetLastError = true, CharSet = CharSet.Auto, CallingConvention = CallingConvention.StdCall)]
        static extern bool DeleteUrlCacheEntry(IntPtr lpszUrlName);
        #endregion

        #region IE History
        // this method gets the url names of the entries in the internet explorer cache
        public static List<string> GetHistory(Pelvera.Windows.Application.UI.ProcessStatusUpdater processStatusUpdater)
        {
            // Lets the status UI offer cancellation; the request is checked once per entry in the
            // loop below.
            if (processStatusUpdater != null)
            {
                processStatusUpdater.CanCancel = true;
            }

            Int64 group_id = 0;
            // cache_entry_info_bufsize is an in/out size that every WinINet call overwrites.
            // next_cache_entry_info_bufsize keeps the size actually allocated, so the two can be
            // compared after a failed call.
            int cache_entry_info_bufsize = 0;
            int next_cache_entry_info_bufsize = 0;

            bool bCache;

            List<string> urls = new List<string>();

            // The group search only feeds the early-exit test that follows; entries are listed
            // without regard to groups.
            IntPtr hWrapperCachegroup = FindFirstUrlCacheGroup(CACHEGROUP_SEARCH_ALL ,0, IntPtr.Zero, 0, ref group_id, IntPtr.Zero);
            if (!hWrapperCachegroup.Equals(IntPtr.Zero) & (ERROR_NO_MORE_ITEMS.Equals(Marshal.GetLastWin32Error())))
            {
                return urls;
            }

            // This first call passes no buffer, so it fails and reports the needed size. A null
            // handle together with ERROR_NO_MORE_ITEMS means the cache has no entries, and an
            // empty list is returned.
            IntPtr hWrapperCache = FindFirstUrlCacheEntry(null, IntPtr.Zero, ref cache_entry_info_bufsize);
            if (hWrapperCache.Equals(IntPtr.Zero) & (ERROR_NO_MORE_ITEMS.Equals(Marshal.GetLastWin32Error())))
            {
                return urls;
            }
            next_cache_entry_info_bufsize = cache_entry_info_bufsize;
            IntPtr cache_entry_info_buffer = Marshal.AllocHGlobal((int)(cache_entry_info_bufsize));
            // Repeats the search with a buffer of the reported size, which receives the first
            // entry; the new handle drives FindNextUrlCacheEntry.
            hWrapperCache = FindFirstUrlCacheEntry(null, cache_entry_info_buffer, ref cache_entry_info_bufsize);
            // Each pass reads the entry now in the buffer and then fetches the next entry into
            // that same buffer.
            for (; ; )
            {
                // Only the fixed header is copied out. Its string pointers point into this same
                // buffer, so the URL has to be read before the buffer is reused.
                INTERNET_CACHE_ENTRY_INFOA internet_cache_entry = (INTERNET_CACHE_ENTRY_INFOA)Marshal.PtrToStructure(cache_entry_info_buffer,typeof(INTERNET_CACHE_ENTRY_INFOA));
                // Resets the in/out size to the real capacity, because the previous call may have
                // written a different value into it.
                cache_entry_info_bufsize = next_cache_entry_info_bufsize;
                string url = Marshal.PtrToStringAnsi(internet_cache_entry.lpszSourceUrlName);

                // Contains is a linear scan, so removing duplicates costs O(n) per entry and O(n²)
                // for the whole walk.
                if (!urls.Contains(url))
                {
                    urls.Add(url);
                }

                bCache = FindNextUrlCacheEntry(hWrapperCache, cache_entry_info_buffer, ref cache_entry_info_bufsize);

                // && binds tighter than ||, so the loop stops on end of enumeration, on a cancel
                // request, or on a failure that left the size equal to the allocated size. For
                // example, a failure that still reports the allocated 600 bytes ends the walk.
                if ((!bCache & ERROR_NO_MORE_ITEMS.Equals(Marshal.GetLastWin32Error())) || (processStatusUpdater != null) && processStatusUpdater.IsCancelRequested || ((!bCache) & (cache_entry_info_bufsize == next_cache_entry_info_bufsize)))
                {
                    break;
                }
                else if (((!bCache) && (cache_entry_info_bufsize > next_cache_entry_info_bufsize)))
                {
                    // The failure reported a larger size, so the buffer grows to that size and the
                    // same fetch is repeated. The entry that did not fit is then read on the next
                    // pass; for example, allocated 600 and reported 900 gives a 900-byte buffer.
                    next_cache_entry_info_bufsize = cache_entry_info_bufsize;
                    // ReAllocHGlobal takes the new byte count as an IntPtr.
                    IntPtr ptrnew = new IntPtr(next_cache_entry_info_bufsize);
                    cache_entry_info_buffer = Marshal.ReAllocHGlobal(cache_entry_info_buffer, ptrnew);
                    bCache = FindNextUrlCacheEntry(hWrapperCache, cache_entry_info_buffer, ref cache_entry_info_bufsize);

                }
            }
            // The URLs were already copied into managed strings, so freeing the buffer leaves the
            // returned list intact.
            Marshal.FreeHGlobal(cache_entry_info_buffer);
            return urls;
        }

        // converts a file time to readable system time
        private static DateTime FileTime2SystemTime(ref FILETIME FileT)
        {
            // The cache stores UTC file times; they are shifted to local time first and then split
            // into calendar fields.
            SYSTEMTIME SysT;
            SysT = new SYSTEMTIME();
            // FileT is passed by ref, so the caller's FILETIME is overwritten with the local
            // value.
            FileTimeToLocalFileTime(ref FileT, ref FileT);
            FileTimeToSystemTime(ref FileT, ref SysT);

            // A year of 0 means SysT was never filled. Returning MinValue avoids the DateTime
            // constructor, which would throw on a zero month and day.
            if ((int)SysT.wYear != 0)
            {
                // Milliseconds are dropped.
                return new DateTime((int)SysT.wYear, (int)SysT.wMonth, (int)SysT.wDay, (int)SysT.wHour, (int)SysT.wMinute, (int)SysT.wSecond);
            }
            return DateTime.MinValue;
        }
        #endregion
    }
}
