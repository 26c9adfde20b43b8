using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Runtime.CompilerServices;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.Serialization;
using Pelvera.DocKIT.Core.Schemas.DeploymentManifest;

#pragma warning disable 1591

namespace Pelvera.DocKIT.UX.View
{
    internal sealed partial class ata
    {
        internal static string myv() => e.GetString(h, 217346, 30);

        internal static string mqs() => e.GetString(h, 230968, 18);

        internal static string mqt() => e.GetString(h, 91970, 80);

        internal static string mqu() => e.GetString(h, 10040, 136);

        internal static string mqv() => e.GetString(h, 135754, 156);

        internal static string mqw() => e.GetString(h, 231970, 22);

        internal static string mqx() => e.GetString(h, 62022, 8);

        internal static string mqy() => e.GetString(h, 63466, 10);

        internal static string mqz() => e.GetString(h, 233596, 16);

        internal static string mra() => e.GetString(h, 60128, 4);

        internal static string mrb() => e.GetString(h, 62022, 10);

        internal static string mrc() => e.GetString(h, 26244, 4);

        internal static string mrd() => e.GetString(h, 236004, 10);

        internal static string mre() => e.GetString(h, 232358, 12);

        internal static string mrf() => e.GetString(h, 236558, 18);

        internal static string mrg() => e.GetString(h, 60126, 6);

        internal static string mrh() => e.GetString(h, 236004, 12);

        internal static string mri() => e.GetString(h, 235178, 26);

        internal static string mrj() => e.GetString(h, 3562, 8);

        internal static string mrk() => e.GetString(h, 3350, 10);

        internal static string mrl() => e.GetString(h, 2988, 24);

        internal static string mrm() => e.GetString(h, 81160, 60);

        internal static string mrn() => e.GetString(h, 248988, 46);

        internal static string mro() => e.GetString(h, 338, 2);

        internal static string mrp() => e.GetString(h, 251122, 114);

        internal static string mrq() => e.GetString(h, 248336, 88);

        internal static string mrr() => e.GetString(h, 245484, 94);

        internal static string mrs() => e.GetString(h, 242418, 6);

        internal static string mrt() => e.GetString(h, 242342, 96);

        internal static string mru() => e.GetString(h, 356, 2);

        internal static string mrv() => e.GetString(h, 20134, 104);

        internal static string mrw() => e.GetString(h, 16534, 154);

        internal static string myw() => e.GetString(h, 23860, 16);

        internal static string mrx() => e.GetString(h, 22766, 26);

        internal static string mry() => e.GetString(h, 22174, 20);

        internal static string mrz() => e.GetString(h, 24244, 4);

        internal static string msa() => e.GetString(h, 113708, 14);

        internal static string msb() => e.GetString(h, 31598, 16);

        internal static string msc() => e.GetString(h, 28510, 16);

        internal static string msd() => e.GetString(h, 25716, 54);

        internal static string mse() => e.GetString(h, 616, 12);

        internal static string msf() => e.GetString(h, 33980, 16);

        internal static string msg() => e.GetString(h, 37238, 46);

        internal static string msh() => e.GetString(h, 210350, 32);

        internal static string msi() => e.GetString(h, 38698, 34);

        internal static string msj() => e.GetString(h, 39240, 18);

        internal static string msk() => e.GetString(h, 123482, 146);

        internal static string msl() => e.GetString(h, 44638, 10);

        internal static string msm() => e.GetString(h, 45078, 18);

        internal static string msn() => e.GetString(h, 46082, 38);

        internal static string mso() => e.GetString(h, 47264, 44);

        internal static string msp() => e.GetString(h, 128166, 44);

        internal static string msq() => e.GetString(h, 49464, 16);

        internal static string msr() => e.GetString(h, 225206, 30);

        internal static string mss() => e.GetString(h, 50748, 22);

        internal static string mst() => e.GetString(h, 131832, 14);

        internal static string msu() => e.GetString(h, 133744, 36);

        internal static string msv() => e.GetString(h, 133688, 32);

        internal static string msw() => e.GetString(h, 40490, 22);

        internal static string msx() => e.GetString(h, 86272, 18);

        internal static string msy() => e.GetString(h, 161684, 52);

        internal static string msz() => e.GetString(h, 246636, 44);

        internal static string mta() => e.GetString(h, 83184, 54);

        internal static string mtb() => e.GetString(h, 103680, 16);

        internal static string mtc() => e.GetString(h, 78718, 16);

        internal static string mtd() => e.GetString(h, 163120, 76);

        internal static string mte() => e.GetString(h, 15720, 54);

        internal static string mtf() => e.GetString(h, 96102, 44);

        internal static string mtg() => e.GetString(h, 174382, 136);

        internal static string mth() => e.GetString(h, 82994, 80);

        internal static string mti() => e.GetString(h, 195706, 122);

        internal static string mtj() => e.GetString(h, 22776, 8);

        internal static string mtk() => e.GetString(h, 2548, 18);

        internal static string mtl() => e.GetString(h, 23990, 30);

        internal static string mtm() => e.GetString(h, 100726, 22);

        internal static string mtn() => e.GetString(h, 200820, 22);

        internal static string mto() => e.GetString(h, 100738, 10);

        internal static string mtp() => e.GetString(h, 208386, 20);

        internal static string mtq() => e.GetString(h, 57062, 18);

        internal static string mtr() => e.GetString(h, 131586, 94);

        internal static string mts() => e.GetString(h, 2548, 12);

        internal static string mtt() => e.GetString(h, 62182, 30);

        internal static string mtu() => e.GetString(h, 144412, 8);

        internal static string mtv() => e.GetString(h, 235214, 156);

        internal static string mtw() => e.GetString(h, 2120, 8);

        internal static string mtx() => e.GetString(h, 4520, 6);

        internal static string mty() => e.GetString(h, 217278, 20);

        internal static string mtz() => e.GetString(h, 211192, 8);

        internal static string mua() => e.GetString(h, 115968, 56);

        internal static string mub() => e.GetString(h, 117872, 66);

        internal static string muc() => e.GetString(h, 119560, 52);

        internal static string mud() => e.GetString(h, 128296, 36);

        internal static string mue() => e.GetString(h, 127586, 30);

        internal static string muf() => e.GetString(h, 224900, 26);

        internal static string mug() => e.GetString(h, 126330, 18);

        internal static string muh() => e.GetString(h, 2946, 4);

        internal static string mui() => e.GetString(h, 132002, 6);

        internal static string muj() => e.GetString(h, 223392, 16);

        internal static string muk() => e.GetString(h, 124550, 22);

        internal static string mul() => e.GetString(h, 123722, 128);

        internal static string mum() => e.GetString(h, 126610, 50);

        internal static string mun() => e.GetString(h, 139140, 38);

        internal static string muo() => e.GetString(h, 141248, 78);

        internal static string mup() => e.GetString(h, 147018, 38);

        internal static string muq() => e.GetString(h, 155592, 54);

        internal static string mur() => e.GetString(h, 244160, 66);

        internal static string mus() => e.GetString(h, 7240, 88);

        internal static string mut() => e.GetString(h, 156832, 114);

        internal static string muu() => e.GetString(h, 164554, 20);

        internal static string muv() => e.GetString(h, 153144, 22);

        internal static string muw() => e.GetString(h, 244160, 18);

        internal static string mux() => e.GetString(h, 83646, 28);

        internal static string muy() => e.GetString(h, 250942, 46);

        internal static string muz() => e.GetString(h, 249498, 88);

        internal static string mva() => e.GetString(h, 163398, 124);

        internal static string mvb() => e.GetString(h, 2548, 24);

        internal static string mvc() => e.GetString(h, 12362, 64);

        internal static string mvd() => e.GetString(h, 40396, 48);

        internal static string mve() => e.GetString(h, 198596, 18);

        internal static string mvf() => e.GetString(h, 198276, 18);

        internal static string mvg() => e.GetString(h, 24902, 18);

        internal static string mvh() => e.GetString(h, 109194, 44);

        internal static string mvi() => e.GetString(h, 195828, 78);

        internal static string mvj() => e.GetString(h, 105770, 98);

        internal static string mvk() => e.GetString(h, 172148, 162);

        internal static string mvl() => e.GetString(h, 62182, 548);

        internal static string mvm() => e.GetString(h, 203976, 18);

        internal static string mvn() => e.GetString(h, 114824, 72);

        internal static string mvo() => e.GetString(h, 218000, 30);

        internal static string mvp() => e.GetString(h, 49172, 24);

        internal static string mvq() => e.GetString(h, 53686, 68);

        internal static string mvr() => e.GetString(h, 240844, 32);

        internal static string mvs() => e.GetString(h, 57700, 32);

        internal static string mvt() => e.GetString(h, 60162, 78);

        internal static string mvu() => e.GetString(h, 37500, 10);

        internal static string mvv() => e.GetString(h, 153088, 36);

        internal static string mvw() => e.GetString(h, 236218, 84);

        internal static string mvx() => e.GetString(h, 249998, 90);

        internal static string mvy() => e.GetString(h, 237046, 34);

        internal static string mvz() => e.GetString(h, 154204, 50);

        internal static string mwa() => e.GetString(h, 248436, 10);

        internal static string mwb() => e.GetString(h, 248146, 16);

        internal static string mwc() => e.GetString(h, 247600, 18);

        internal static string mwd() => e.GetString(h, 162494, 20);

        internal static string mwe() => e.GetString(h, 78512, 20);

        internal static string mwf() => e.GetString(h, 161232, 18);

        internal static string mwg() => e.GetString(h, 76758, 18);

        internal static string mwh() => e.GetString(h, 76088, 18);

        internal static string mwi() => e.GetString(h, 243516, 18);

        internal static string mwj() => e.GetString(h, 75140, 18);

        internal static string mwk() => e.GetString(h, 242560, 18);

        internal static string mwl() => e.GetString(h, 74024, 30);

        internal static string mwm() => e.GetString(h, 241850, 26);

        internal static string mwn() => e.GetString(h, 250988, 98);

        internal static string mwo() => e.GetString(h, 86600, 30);

        internal static string mwp() => e.GetString(h, 33958, 10);

        #region -- Helpers --

        internal static byte[] Unpack(byte[] source) { byte[] result = new byte[GetDecompressedSize(source, 0)]; Decompress(source, 0, result, 0); return result; }

        internal static uint ReadUInt32(byte[] buffer, int offset, int byteCount) { switch (byteCount) { case 4: return buffer[offset] + ((uint)buffer[offset + 1] << 8) + ((uint)buffer[offset + 2] << 16) + ((uint)buffer[offset + 3] << 24); case 3: return buffer[offset] + ((uint)buffer[offset + 1] << 8) + ((uint)buffer[offset + 2] << 16); case 2: return buffer[offset] + ((uint)buffer[offset + 1] << 8); case 1: return buffer[offset]; } return 0; }

        internal static void CopyBytes(byte[] source, int sourceOffset, byte[] destination, int destinationOffset, int length) { for (int index = 0; index < length; index++) { destination[destinationOffset + index] = source[sourceOffset + index]; } }

        internal static int GetDecompressedSize(byte[] source, int offset) { if (ReadUInt32(source, offset, 4) != 961696590) { int fieldSize = ((source[offset] & 2) == 2) ? 4 : 1; uint value = ReadUInt32(source, offset + fieldSize + 1, fieldSize); return (int)value & (int)(uint.MaxValue >> ((4 - fieldSize) * 8)); } return (int)ReadUInt32(source, offset + 12, 4); }

        internal static int GetCompressedSize(byte[] source, int offset) { if (ReadUInt32(source, offset, 4) != 961696590) { int fieldSize = ((source[offset] & 2) == 2) ? 4 : 1; uint value = ReadUInt32(source, offset + 1, fieldSize); return (int)value & (int)(uint.MaxValue >> ((4 - fieldSize) * 8)); } return (int)ReadUInt32(source, offset + 8, 4); }

        internal static void DecompressBlock(byte[] source, int sourceOffset, int compressedSize, byte[] destination, int destinationOffset, int size)
        {
            int src = sourceOffset;
            int dst = destinationOffset;
            int end = destinationOffset + size;
            int lastMatchStart = end - 3;
            uint control = 1;
            if ((compressedSize == 0) || (size == 0)) { return; }
            if (dst >= lastMatchStart) { src += 4; while (dst < end) { destination[dst++] = source[src++]; } return; }
            while (true)
            {
                if (control == 1) { control = ReadUInt32(source, src, 4); src += 4; }
                uint word = ReadUInt32(source, src, 4);
                if ((control & 1) == 1)
                {
                    control >>= 1;
                    uint distance;
                    if ((word & 3) == 0) { distance = (word & 255) >> 2; CopyBytes(destination, dst - (int)distance, destination, dst, 3); dst += 3; src += 1; }
                    else if ((word & 2) == 0) { distance = (word & 65535) >> 2; CopyBytes(destination, dst - (int)distance, destination, dst, 3); dst += 3; src += 2; }
                    else
                    {
                        uint length;
                        if ((word & 1) == 0) { distance = (word & 65535) >> 6; length = ((word >> 2) & 15) + 3; CopyBytes(destination, dst - (int)distance, destination, dst, (int)length); dst += (int)length; src += 2; }
                        else if ((word & 4) == 0) { distance = (word & 16777215) >> 8; length = ((word >> 3) & 31) + 3; CopyBytes(destination, dst - (int)distance, destination, dst, (int)length); dst += (int)length; src += 3; }
                        else if ((word & 8) == 0)
                        {
                            distance = word >> 15;
                            if (distance != 0) { length = ((word >> 4) & 2047) + 3; src += 4; }
                            else { length = ReadUInt32(source, src + 4, 4); distance = ReadUInt32(source, src + 8, 4); src += 12; }
                            CopyBytes(destination, dst - (int)distance, destination, dst, (int)length); dst += (int)length;
                        }
                        else
                        {
                            byte fill = (byte)(word >> 16); length = word >> 4 & 0xfff;
                            if (length != 0) { src += 3; } else { length = ReadUInt32(source, src + 3, 4); src += 7; }
                            for (int index = 0; index < length; index++) { destination[dst++] = fill; }
                        }
                    }
                }
                else
                {
                    CopyBytes(source, src, destination, dst, 4);
                    int bits = (int)control & 15;
                    int literals = 0;
                    if (bits % 2 == 0) { bits /= 2; if (bits % 2 > 0) { literals = 1; } else { bits /= 2; literals = ((bits % 2) > 0) ? 2 : ((bits == 0) ? 4 : 3); } }
                    dst += literals; src += literals; control >>= literals;
                    if (dst >= lastMatchStart) { break; }
                }
            }
            while (dst < end) { if (control == 1) { src += 4; control = 2147483648; } if ((1 > destinationOffset + size - dst)) { return; } destination[dst++] = source[src++]; control >>= 1; }
        }

        internal static int Decompress(byte[] source, int sourceOffset, byte[] destination, int destinationOffset) { int compressedSize = GetCompressedSize(source, sourceOffset); int size = GetDecompressedSize(source, sourceOffset); if (size == 0) { return 0; } if (ReadUInt32(source, sourceOffset, 4) == 961696590) { if (ReadUInt32(source, sourceOffset + 16, 4) != 1) { CopyBytes(source, sourceOffset + 32, destination, destinationOffset, size); } else { DecompressBlock(source, sourceOffset + 32, compressedSize, destination, destinationOffset, size); } return size; } if ((source[sourceOffset] & 252) == 0) { int fieldSize = ((source[sourceOffset] & 2) == 2) ? 4 : 1; int headerSize = 2 * fieldSize + 1; if ((source[sourceOffset] & 1) == 1) { DecompressBlock(source, sourceOffset + headerSize, compressedSize, destination, destinationOffset, size); } else { CopyBytes(source, sourceOffset + headerSize, destination, destinationOffset, size); } return size; } return 0; }


        #endregion
    }
}
namespace Pelvera.DocKIT.Core
{
    /// <summary>
    /// Defines the available evaluation types for licensing.
    /// </summary>
    public enum EvalTypes
    {
        Expired,
        Eval,
        Full,
        NFRLicense,
        MultiServer,
        Consulting
    }
    /// <summary>
    /// Defines the possible execution outcomes for a task or operation.
    /// </summary>
    public enum ExecutionResult
    {
        NotStarted,
        Incomplete,
        Completed,
        Cancelled,
        Faulted,
        EvalLimitReached,
        EvalExpired
    }
}

namespace Pelvera.DocKIT.Core.Azure
{
    public enum BlobContainerReference
    {
        Content,
        Package,
        Manifest
    }

    public enum CMPackageCloudUploadStages
    {
        PreparationStage,
        UploadFilesStage,
        MigrationStage,
        CompletedStage,
        CancellationStage
    }
    public enum CMPackageUploadFileType
    {
        Content,
        Manifest
    }
    public enum TrackLevelOptions
    {
        BlobUploadCompletion,
        ManifestCompletion,
    }

    public enum MigrationJobEventType
    {
        JobQueued,
        JobLogFileCreate,
        JobStart,
        JobProgress,
        JobWarning,
        JobError,
        JobCancelled,
        JobEnd,
        Encrypted
    }

    public enum CMPackageCloudUploadState
    {
        Pending,
        Scheduled,
        Preparing,
        InProgress,
        Finalizing,
        Completed,
        Ignored,
        Cancelled,
        Faulted,
        Creating,
        Created
    }
    public enum ReplicationCategory
    {
        None,
        List,
        Site
    }
    public enum FilterContionState
    {
        NULL,
        Available,
        NotAvailable,
        TableCreationFailed,
        Success,
        Failed
    }
    public enum JobEntityState
    {
        Upload,
        Replicate,
        Manifest
    }
    public enum JobStageState
    {
        NotStarted,
        Running,
        Waiting,
        Completed
    }
    public enum MappedPrincipalCacheState
    {
        NotMapped,
        NotFound,
        Found,
    }
    public enum MappingScope
    {
        EnableUserMapping,
        EnableDomainMapping,
        FullMapping,
    }
    public enum FileSystemObjectType
    {
        Unknown = 0,
        File = 1,
        Folder = 2,
        Web = 3,
        List = 4,
        Column = 5,
        Permission = 6,
        ContentType = 7,
        View = 8,
        Feature = 9
    }
    public interface ICancellable
    {
        Int32 Cancel();
        void Cancel(Guid uniqueID, String sourceFilePath);
        Boolean CanProceed { get; }
    }
}

namespace Pelvera.DocKIT.Core.Azure.Validation
{
    public interface IValidator
    {
        Boolean IsFixRun { get; set; }
        Settings.ValidatorType ValidatorType { get; }
        ValidatorActivityTracker Activitytracker { get; }
        Task<Boolean> ValidateAsync();
    }
}
namespace Pelvera.DocKIT.Core.Orchestration
{
    public interface IProcessIndicator
    {
        void ReportProgress(Azure.CMPackageCloudUploadStatisticsReport statistics);
        void ReportProgress(Azure.CMPackageCloudUploadProgressReport progress);
    }
    public enum RoleType
    {
        Unknown,
        Monitor,
        Executive
    }
}

namespace Pelvera.DocKIT.Core.Schemas.DeploymentExportSettings
{
    [Serializable]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-exportsettings-schema")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    public enum SPDeploymentObjectType
    {
        Site,
        Web,
        Folder,
        List,
        ListItem,
        File,
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-exportsettings-schema")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [Serializable]
    public enum SPExportMethodType {
        
        /// <remarks/>
        ExportAll,
        
        /// <remarks/>
        ExportChanges,
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-exportsettings-schema")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [Serializable]
    public enum SPIncludeDescendants {
        
        /// <remarks/>
        None,
        
        /// <remarks/>
        Content,
        
        /// <remarks/>
        All,
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-exportsettings-schema")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [Serializable]
    public enum SPIncludeSecurity {
        
        /// <remarks/>
        None,
        
        /// <remarks/>
        WssOnly,
        
        /// <remarks/>
        All,
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-exportsettings-schema")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [Serializable]
    public enum SPIncludeVersions {
        
        /// <remarks/>
        LastMajor,
        
        /// <remarks/>
        CurrentVersion,
        
        /// <remarks/>
        LastMajorAndMinor,
        
        /// <remarks/>
        All,
    }

}


namespace Pelvera.DocKIT.Core.Schemas.DeploymentManifest {
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-manifest-schema")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [Serializable]
    public enum AnonymousState {
        
        /// <remarks/>
        Disabled,
        
        /// <remarks/>
        Enabled,
        
        /// <remarks/>
        On,
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-manifest-schema")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [Serializable]
    public enum DefaultItemOpen {
        
        /// <remarks/>
        Browser,
        
        /// <remarks/>
        PreferClient,
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-manifest-schema")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [Serializable]
    public enum DraftVisibilityType {
        
        /// <remarks/>
        Reader,
        
        /// <remarks/>
        Author,
        
        /// <remarks/>
        Approver,
    }

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-manifest-schema", IncludeInSchema=false)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [Serializable]
    public enum ItemsChoiceType {
        
        /// <remarks/>
        Aggregations,
        
        /// <remarks/>
        CalendarSettings,
        
        /// <remarks/>
        CalendarViewStyles,
        
        /// <remarks/>
        Formats,
        
        /// <remarks/>
        GroupByFooter,
        
        /// <remarks/>
        GroupByHeader,
        
        /// <remarks/>
        InlineEdit,
        
        /// <remarks/>
        JS,
        
        /// <remarks/>
        JSLink,
        
        /// <remarks/>
        Joins,
        
        /// <remarks/>
        List,
        
        /// <remarks/>
        ListFormBody,
        
        /// <remarks/>
        MetaData,
        
        /// <remarks/>
        Method,
        
        /// <remarks/>
        Mobile,
        
        /// <remarks/>
        MobileItemLimit,
        
        /// <remarks/>
        OpenApplicationExtension,
        
        /// <remarks/>
        PagedClientCallbackRowset,
        
        /// <remarks/>
        PagedRecurrenceRowset,
        
        /// <remarks/>
        PagedRowset,
        
        /// <remarks/>
        ParameterBindings,
        
        /// <remarks/>
        ProjectedFields,
        
        /// <remarks/>
        Query,
        
        /// <remarks/>
        RowLimit,
        
        /// <remarks/>
        RowLimitExceeded,
        
        /// <remarks/>
        Script,
        
        /// <remarks/>
        Toolbar,
        
        /// <remarks/>
        View,
        
        /// <remarks/>
        ViewBidiHeader,
        
        /// <remarks/>
        ViewBody,
        
        /// <remarks/>
        ViewData,
        
        /// <remarks/>
        ViewEmpty,
        
        /// <remarks/>
        ViewFields,
        
        /// <remarks/>
        ViewFooter,
        
        /// <remarks/>
        ViewHeader,
        
        /// <remarks/>
        ViewStyle,
        
        /// <remarks/>
        WebParts,
        
        /// <remarks/>
        Xsl,
        
        /// <remarks/>
        XslLink,
    }

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-manifest-schema", IncludeInSchema=false)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [Serializable]
    public enum ItemsChoiceType1 {
        
        /// <remarks/>
        Aggregations,
        
        /// <remarks/>
        CalendarSettings,
        
        /// <remarks/>
        CalendarViewStyles,
        
        /// <remarks/>
        Formats,
        
        /// <remarks/>
        GroupByFooter,
        
        /// <remarks/>
        GroupByHeader,
        
        /// <remarks/>
        InlineEdit,
        
        /// <remarks/>
        JS,
        
        /// <remarks/>
        JSLink,
        
        /// <remarks/>
        Joins,
        
        /// <remarks/>
        List,
        
        /// <remarks/>
        ListFormBody,
        
        /// <remarks/>
        MetaData,
        
        /// <remarks/>
        Method,
        
        /// <remarks/>
        Mobile,
        
        /// <remarks/>
        MobileItemLimit,
        
        /// <remarks/>
        OpenApplicationExtension,
        
        /// <remarks/>
        PagedClientCallbackRowset,
        
        /// <remarks/>
        PagedRecurrenceRowset,
        
        /// <remarks/>
        PagedRowset,
        
        /// <remarks/>
        ParameterBindings,
        
        /// <remarks/>
        ProjectedFields,
        
        /// <remarks/>
        Query,
        
        /// <remarks/>
        RowLimit,
        
        /// <remarks/>
        RowLimitExceeded,
        
        /// <remarks/>
        Script,
        
        /// <remarks/>
        Toolbar,
        
        /// <remarks/>
        View,
        
        /// <remarks/>
        ViewBidiHeader,
        
        /// <remarks/>
        ViewBody,
        
        /// <remarks/>
        ViewData,
        
        /// <remarks/>
        ViewEmpty,
        
        /// <remarks/>
        ViewFields,
        
        /// <remarks/>
        ViewFooter,
        
        /// <remarks/>
        ViewHeader,
        
        /// <remarks/>
        ViewStyle,
        
        /// <remarks/>
        WebParts,
        
        /// <remarks/>
        Xsl,
        
        /// <remarks/>
        XslLink,
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-manifest-schema")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [Serializable]
    public enum ListItemDocType {
        
        /// <remarks/>
        File,
        
        /// <remarks/>
        Folder,
        
        /// <remarks/>
        Unknown,
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-manifest-schema")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [Serializable]
    public enum SPBaseType {
        
        /// <remarks/>
        UnspecifiedBaseType,
        
        /// <remarks/>
        GenericList,
        
        /// <remarks/>
        DocumentLibrary,
        
        /// <remarks/>
        Unused,
        
        /// <remarks/>
        DiscussionBoard,
        
        /// <remarks/>
        Survey,
        
        /// <remarks/>
        Issue,
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-manifest-schema")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [Serializable]
    public enum SPBrowserFileHandling {
        
        /// <remarks/>
        Permissive,
        
        /// <remarks/>
        Strict,
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-manifest-schema")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [Serializable]
    public enum SPDictionaryEntryAccess {
        
        /// <remarks/>
        ReadOnly,
        
        /// <remarks/>
        ReadWrite,
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-manifest-schema")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [Serializable]
    public enum SPDictionaryEntryValueType {
        
        /// <remarks/>
        String,
        
        /// <remarks/>
        Integer,
        
        /// <remarks/>
        Time,
        
        /// <remarks/>
        StringVector,
        
        /// <remarks/>
        Boolean,
        
        /// <remarks/>
        FileSystemTime,
        
        /// <remarks/>
        IntVector,
        
        /// <remarks/>
        Double,
        
        /// <remarks/>
        LongText,
        
        /// <remarks/>
        Empty,
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-manifest-schema")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [Serializable]
    public enum SPEventHostType {
        
        /// <remarks/>
        Site,
        
        /// <remarks/>
        Web,
        
        /// <remarks/>
        List,
        
        /// <remarks/>
        ListItem,
        
        /// <remarks/>
        ContentType,
        
        /// <remarks/>
        Feature,
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-manifest-schema")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [Serializable]
    public enum SPEventReceiverSynchronization {
        
        /// <remarks/>
        Default,
        
        /// <remarks/>
        Synchronous,
        
        /// <remarks/>
        Asynchronous,
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-manifest-schema")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [Serializable]
    public enum SPEventReceiverType {
        
        /// <remarks/>
        ItemAdding,
        
        /// <remarks/>
        ItemUpdating,
        
        /// <remarks/>
        ItemDeleting,
        
        /// <remarks/>
        ItemCheckingIn,
        
        /// <remarks/>
        ItemCheckingOut,
        
        /// <remarks/>
        ItemUncheckingOut,
        
        /// <remarks/>
        ItemAttachmentAdding,
        
        /// <remarks/>
        ItemAttachmentDeleting,
        
        /// <remarks/>
        ItemFileMoving,
        
        /// <remarks/>
        ItemVersionDeleting,
        
        /// <remarks/>
        FieldAdding,
        
        /// <remarks/>
        FieldUpdating,
        
        /// <remarks/>
        FieldDeleting,
        
        /// <remarks/>
        ListAdding,
        
        /// <remarks/>
        ListDeleting,
        
        /// <remarks/>
        SiteDeleting,
        
        /// <remarks/>
        WebDeleting,
        
        /// <remarks/>
        WebMoving,
        
        /// <remarks/>
        WebAdding,
        
        /// <remarks/>
        GroupAdding,
        
        /// <remarks/>
        GroupUpdating,
        
        /// <remarks/>
        GroupDeleting,
        
        /// <remarks/>
        GroupUserAdding,
        
        /// <remarks/>
        GroupUserDeleting,
        
        /// <remarks/>
        RoleDefinitionAdding,
        
        /// <remarks/>
        RoleDefinitionUpdating,
        
        /// <remarks/>
        RoleDefinitionDeleting,
        
        /// <remarks/>
        RoleAssignmentAdding,
        
        /// <remarks/>
        RoleAssignmentDeleting,
        
        /// <remarks/>
        InheritanceBreaking,
        
        /// <remarks/>
        InheritanceResetting,
        
        /// <remarks/>
        ItemAdded,
        
        /// <remarks/>
        ItemUpdated,
        
        /// <remarks/>
        ItemDeleted,
        
        /// <remarks/>
        ItemCheckedIn,
        
        /// <remarks/>
        ItemCheckedOut,
        
        /// <remarks/>
        ItemUncheckedOut,
        
        /// <remarks/>
        ItemAttachmentAdded,
        
        /// <remarks/>
        ItemAttachmentDeleted,
        
        /// <remarks/>
        ItemFileMoved,
        
        /// <remarks/>
        ItemFileConverted,
        
        /// <remarks/>
        ItemFileTransformed,
        
        /// <remarks/>
        ItemVersionDeleted,
        
        /// <remarks/>
        FieldAdded,
        
        /// <remarks/>
        FieldUpdated,
        
        /// <remarks/>
        FieldDeleted,
        
        /// <remarks/>
        ListAdded,
        
        /// <remarks/>
        ListDeleted,
        
        /// <remarks/>
        SiteDeleted,
        
        /// <remarks/>
        WebDeleted,
        
        /// <remarks/>
        WebMoved,
        
        /// <remarks/>
        WebProvisioned,
        
        /// <remarks/>
        WebRestored,
        
        /// <remarks/>
        GroupAdded,
        
        /// <remarks/>
        GroupUpdated,
        
        /// <remarks/>
        GroupDeleted,
        
        /// <remarks/>
        GroupUserAdded,
        
        /// <remarks/>
        GroupUserDeleted,
        
        /// <remarks/>
        RoleDefinitionAdded,
        
        /// <remarks/>
        RoleDefinitionUpdated,
        
        /// <remarks/>
        RoleDefinitionDeleted,
        
        /// <remarks/>
        RoleAssignmentAdded,
        
        /// <remarks/>
        RoleAssignmentDeleted,
        
        /// <remarks/>
        InheritanceBroken,
        
        /// <remarks/>
        InheritanceReset,
        
        /// <remarks/>
        EmailReceived,
        
        /// <remarks/>
        ContextEvent,
        
        /// <remarks/>
        InvalidReceiver,
        
        /// <remarks/>
        WorkflowCompleted,
    }
}
