/*
 * Flag enums for drawing shell and image list icons. Every nonzero member is a single bit, so
 * members combine with bitwise OR, and the zero member of each enum means no flag is set.
 */
using System;
using System.Net.Http;
using System.Windows;
using System.Windows.Markup;
using IWshRuntimeLibrary;
using Newtonsoft.Json;

namespace Pelvera.DocKIT.UX.Model
{
    #region ShellIconStateConstants
    [Flags]
    public enum ShellIconStateConstants
    {
        /// <summary>
        /// For example, ShellIconStateLinkOverlay combined with ShellIconStateSelected gives
        /// 0x18000.
        /// </summary>
        ShellIconStateNormal = 0x000,
        ShellIconStateLinkOverlay = 0x08000,
        ShellIconStateSelected = 0x10000,
        ShellIconStateOpen = 0x2,
        ShellIconAddOverlays = 0x20
    }
    #endregion
    #region ImageListDrawItemConstants
    [Flags()]
    public enum ImageListDrawItemConstants
    {
        ILD_NORMAL = 0x0,
        ILD_TRANSPARENT = 0x1,
        ILD_BLEND25 = 0x2,
        ILD_SELECTED = 0x4,
        ILD_MASK = 0x10,
        ILD_IMAGE = 0x20,
        ILD_ROP = 0x40,
        ILD_PRESERVEALPHA = 0x1000,
        ILD_SCALE = 0x2000,
        ILD_DPISCALE = 0x4000
    }

    #endregion


    #region ImageListDrawStateConstants
    [Flags()]
    public enum ImageListDrawStateConstants
    {
        ILS_NORMAL = 0x0,
        ILS_GLOW = 0x1,
        ILS_SHADOW = 0x2,
        ILS_SATURATE = 0x4,
        ILS_ALPHA = 0x8
    }
    #endregion

}
