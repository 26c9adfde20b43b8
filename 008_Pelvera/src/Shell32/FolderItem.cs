/*
 * Declares the part of the Shell32 FolderItem interface the program uses: a readable and writable
 * Name, which is the default member, and a read-only Path. _VtblGap1_2 reserves two slots ahead of
 * Name so that both members land on their COM vtable positions.
 */
using System;
using System.Runtime.CompilerServices;
using System.Reflection;
using System.Runtime.InteropServices;

namespace Shell32
{
    [Guid("FAC32C80-CBE4-11CE-8350-444553540000"), DefaultMember("Name"), TypeIdentifier]
    [ComImport]
    public interface FolderItem
    {
        void _VtblGap1_2();

        [DispId(0)]
        string Name
        {
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(1610743812)]
        string Path { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743812)]
[return: MarshalAs(UnmanagedType.BStr)]
get; }
    }
}
