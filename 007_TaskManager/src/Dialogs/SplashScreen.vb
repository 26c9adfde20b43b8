Imports Pelvera
Imports Pelvera.Windows.Application

Namespace Dialogs
Public Class SplashScreen

    Public Sub LoadDetails()
        Dim tmpLicenseInfo As String = String.Empty

        lblProductName.Text = Usage.Product.FullName & Usage.Product.EditionName
        lblVersion.Text = StringTable.VersionPrefix() & Usage.Product.Version
        lblCopyRight.Text = Usage.Product.CopyRight & StringTable.CopyRightSeparator() & Usage.Product.Contact
        lblLicenseInfo.Text = tmpLicenseInfo
    End Sub

    Public Sub OnProcessStatusUpdate(ByVal statusText As String)
        lblAction.Text = statusText
        ' Refresh repaints the label at once, so the new text shows even while the caller keeps
        ' the UI thread busy.
        lblAction.Refresh()
    End Sub

End Class
End Namespace
