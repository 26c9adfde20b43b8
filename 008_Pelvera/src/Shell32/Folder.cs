/*
 * Declares the part of the Shell32 COM Folder interface the program calls, with Title as the
 * default member and Items for its contents. It also declares the shell's special folder
 * constants. As an embedded interop type it is matched to the COM type by GUID, so its member
 * order must follow the COM vtable.
 */
using System;
using System.Runtime.CompilerServices;
using System.Reflection;
using System.Runtime.InteropServices;

namespace Shell32
{
    [Guid("BBCBDE60-C3FF-11CE-8350-444553540000"), ComImport]
    [TypeIdentifier]
    [DefaultMember("Title")]
    public interface Folder
    {
        [DispId(0)]
        string Title
        {
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispId(0), MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// Stands in for three vtable slots between Title and Items; without it, Items would call
        /// the wrong slot.
        /// </summary>
        void _VtblGap1_3();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(1610743812)]
        FolderItems Items();
    }
    #region ShellSpecialFolderConstants
    [TypeIdentifier("50a7e9b0-70ef-11d1-b75a-00a0c90564fe", "Shell32.ShellSpecialFolderConstants")]
    [Guid("CA31EA20-48D0-11CF-8350-444553540000")]
    public enum ShellSpecialFolderConstants
    {
        /// <summary>
        /// A member without a value follows the one before it, so ssfCONTROLS is 3, ssfDRIVES is 17
        /// and ssfSYSTEMx86 is 41.
        /// </summary>
        ssfDESKTOP,

        ssfPROGRAMS = 2,

        ssfCONTROLS,

        ssfPRINTERS,

        ssfPERSONAL,

        ssfFAVORITES,

        ssfSTARTUP,

        ssfRECENT,

        ssfSENDTO,

        ssfBITBUCKET,

        ssfSTARTMENU,

        ssfDESKTOPDIRECTORY = 16,

        ssfDRIVES,

        ssfNETWORK,

        ssfNETHOOD,

        ssfFONTS,

        ssfTEMPLATES,

        ssfCOMMONSTARTMENU,

        ssfCOMMONPROGRAMS,

        ssfCOMMONSTARTUP,

        ssfCOMMONDESKTOPDIR,

        ssfAPPDATA,

        ssfPRINTHOOD,

        ssfLOCALAPPDATA,

        ssfALTSTARTUP,

        ssfCOMMONALTSTARTUP,

        ssfCOMMONFAVORITES,

        ssfINTERNETCACHE,

        ssfCOOKIES,

        ssfHISTORY,

        ssfCOMMONAPPDATA,

        ssfWINDOWS,

        ssfSYSTEM,

        ssfPROGRAMFILES,

        ssfMYPICTURES,

        ssfPROFILE,

        ssfSYSTEMx86,

        ssfPROGRAMFILESx86 = 48
    }
    #endregion
}
