' Loads an image from a file path in the constructor and keeps it open until Dispose, exposing its
' size, pixel format, resolution and frame count through read-only getters on that one image.
' Width and Height are returned as text with a resource unit suffix, and Dimensions joins the two.
' Every getter reads the held image, so callers must use them before Dispose. A load failure is
' logged and rethrown, while a dispose failure is logged and swallowed.
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports Pelvera.DocKIT.Core.Logging

Namespace FileParsers
<System.Runtime.InteropServices.ComVisibleAttribute(False)>
Friend Class PictureDescriptor
    Implements IDisposable

#Region " Fields "

    ''' <summary>
    ''' Set only by the constructor and released by Dispose.
    ''' </summary>
    Dim oPicture As System.Drawing.Image 'Photo object
    Dim oPropertyItem As PropertyItem
    Dim oEncoding As ASCIIEncoding = Encoding.ASCII
    Dim sFileName As String = Nothing 'File name

#End Region

#Region " Methods "

    ''' <summary>
    ''' A load failure is logged and then rethrown, so no instance is left without an image.
    ''' </summary>
    Public Sub New(ByVal Filename As String)
        Try
            oPicture = System.Drawing.Image.FromFile(Filename)
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, Resource.IO_Utilities_Rasterization_LogTitle_Constructor, Resource.IO_Utilities_Rasterization_LogSubTitle_Constructor + ex.Message)
            Throw
        End Try
    End Sub

#End Region

#Region " Properties "

    Public ReadOnly Property Width() As String
        Get
            ' The integer width is turned into text and the unit suffix is appended, so a
            ' 640-pixel image gives "640" followed by the suffix.
            Return (oPicture.Width & Resource.IO_Utilities_Rasterization_Pixel)
        End Get
    End Property

    Public ReadOnly Property PixelFormat() As PixelFormat
        Get
            Return oPicture.PixelFormat
        End Get
    End Property

    Public ReadOnly Property Height() As String
        Get
            Return (oPicture.Height & Resource.IO_Utilities_Rasterization_Pixel)
        End Get
    End Property

    'Get number of frames in the file
    Public ReadOnly Property FrameCount() As Integer
        Get
            ' Get the list of dimensions from the Image object.
            Dim dimensionIDs As Guid() = oPicture.FrameDimensionsList
            ' Only the first dimension in the list is counted, so the count is frames along that
            ' dimension alone.
            Dim frameDimension As FrameDimension = New FrameDimension(dimensionIDs(0))
            ' Number of frames
            Return oPicture.GetFrameCount(frameDimension)
        End Get
    End Property

    Public Property VerticalResolution() As UInteger
        Get
            ' CType rounds the Single to the nearest whole number, with halves going to even, so
            ' 72.6 becomes 73 and 96.5 becomes 96.
            Return CType(oPicture.VerticalResolution, UInteger)
        End Get
        Set(ByVal value As UInteger)

        End Set
    End Property

    Public Property HorizontalResolution() As UInteger
        Get
            Return CType(oPicture.HorizontalResolution, UInteger)
        End Get
        Set(ByVal value As UInteger)

        End Set
    End Property

    Public Overloads ReadOnly Property Dimensions() As String
        Get
            ' Both parts already carry the unit suffix, so 640 by 480 reads as width text,
            ' separator, then height text.
            Return (Width + Resource.IO_Utilities_Rasterization_X_seperate + Height)
        End Get
    End Property

#End Region

#Region " Method "

    Public Sub Dispose() Implements System.IDisposable.Dispose
        Try
            ' Any exception here is logged and not rethrown, so Dispose never fails for the
            ' caller.
            oPicture.Dispose()
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, Resource.IO_Utilities_Rasterization_LogTitle_Constructor, Resource.IO_Utilities_Rasterization_LogSubTitle_Dispose, Resource.IO_Utilities_Rasterization_Reason_Dispose + ex.Message)
        End Try
    End Sub

#End Region

End Class
End Namespace
