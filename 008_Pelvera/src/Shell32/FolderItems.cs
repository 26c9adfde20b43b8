/*
 * Lets foreach walk a shell folder's items. GetEnumerator, at dispatch ID -4, goes through the
 * runtime's enumerator marshaler, and four reserved slots come before it.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Shell32
{
    [Guid("744129E0-CBE5-11CE-8350-444553540000"), ComImport, TypeIdentifier]
    public interface FolderItems : IEnumerable
    {
        void _VtblGap1_4();
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        [DispId(-4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        new IEnumerator GetEnumerator();
    }
}
