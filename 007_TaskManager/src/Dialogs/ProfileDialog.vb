' Provides a ToolStrip renderer that keeps item text white and paints checked buttons as a
' GhostWhite block with SteelBlue text. It also provides a form that creates a profile from a user
' name and password. On OK the form validates its three text boxes, stores the trimmed values, and
' adds the profile through ProfileManagerBase only if that name does not already exist.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DMS

Namespace Dialogs
	Friend Class MyRenderer
		Inherits ToolStripProfessionalRenderer

		''' <summary>
		''' Runs for each item as it joins the strip, so every item starts with white text.
		''' </summary>
		Protected Overrides Sub InitializeItem(ByVal item As ToolStripItem)
			MyBase.InitializeItem(item)
			item.ForeColor = Color.White
		End Sub
		Protected Overrides Sub Initialize(ByVal item As ToolStrip)
			MyBase.Initialize(item)
			item.ForeColor = Color.White
		End Sub


		' Method used to "clear" the down button by expanding the select (Hot) button
		Protected Overrides Sub OnRenderButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
			' Only unselected items get the base background, so a selected item has no hot
			' highlight painted under the pointer.
			If e.Item.Selected = False Then
				MyBase.OnRenderButtonBackground(e)
			Else
				' Use "as" in preference to "is" for performance (a no no doesn't cause an exception)
				Dim btn As Object = TryCast(e.Item, ToolStripButton)
				If Not btn Is Nothing Then
					If TypeOf btn Is ToolStripButton Then

						Dim bounds As New Rectangle(0, 0, e.Item.Size.Width - 1, e.Item.Size.Height - 1)
						e.Item.ForeColor = Color.White
					End If
				End If
			End If

			' Runs after either branch above, so a checked button is drawn over any earlier
			' painting. For example, an unselected checked button gets the base background, then
			' the GhostWhite fill with SteelBlue text, and unchecking it restores white text.
			Dim but As Object = TryCast(e.Item, ToolStripButton)
			If but IsNot Nothing AndAlso but.Checked Then
				Dim r As New Rectangle(0, 0, e.Item.Size.Width - 1, e.Item.Size.Height - 1)
				e.Graphics.FillRectangle(Brushes.GhostWhite, r)
				e.Graphics.DrawRectangle(Pens.GhostWhite, r)
				e.Item.ForeColor = Color.SteelBlue
			ElseIf but IsNot Nothing AndAlso Not but.Checked Then
				e.Item.ForeColor = Color.White
			End If
		End Sub

		Protected Overrides Sub OnRenderItemBackground(ByVal e As ToolStripItemRenderEventArgs)
			MyBase.OnRenderItemBackground(e)
		End Sub
	End Class
	''' <summary>
	'''	Represents the Profile dialog
	''' </summary>
    Public Class ProfileDialog
        Inherits Form

#Region " Windows Form Designer generated code "
        Public Sub New()
            MyBase.New()
            'This call is required by the Windows Form Designer.
            InitializeComponent()
            'Add any initialization after the InitializeComponent() call.
        End Sub

#End Region


        Private _userName As String
        Private _password As String

        Public ReadOnly Property UserName() As String
            Get
                Return _userName
            End Get
        End Property

        Public ReadOnly Property Password() As String
            Get
                Return _password
            End Get
        End Property

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

            ' The fields are set only after validation passes, so a failed check leaves UserName
            ' and Password as they were.
            If Validate() Then
                _userName = txtUserName.Text.Trim
                _password = txtPassword.Text.Trim
                Try
                    ' Existence is checked first so that an existing name is reported rather than
                    ' added again. Only a successful add sets DialogResult, which closes the modal
                    ' form, and every other outcome leaves it open.
                    If Not Pelvera.DMS.ProfileManagerBase.IsProfileExists(_userName) Then
                        If Pelvera.DMS.ProfileManagerBase.AddProfile(_userName, _password) Then
                            Me.DialogResult = Windows.Forms.DialogResult.OK
                        Else
                            MessageBox.Show(My.Resources.ep, My.Resources.ew, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        MessageBox.Show(My.Resources.agd & _userName & My.Resources.eq, My.Resources.ew, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Catch ex As Exception
                    ' Exceptions are written to the error log without a message box, and the
                    ' dialog stays open.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.es, My.Resources.bbo, ex.Message)
                End Try
            End If
        End Sub

        Private Function Validate() As Boolean
            If Trim(txtUserName.Text) = My.Resources.bb Then
                MessageBox.Show(My.Resources.bqh, My.Resources.ew, MessageBoxButtons.OK, MessageBoxIcon.Information)

                If txtUserName.CanFocus Then
                    txtUserName.Focus()
                End If
                Return False
            ElseIf txtPassword.Text.Trim = My.Resources.bb And txtConfirmPassword.Text.Trim = My.Resources.bb Then
                MessageBox.Show(My.Resources.map, My.Resources.ew, MessageBoxButtons.OK, MessageBoxIcon.Information)

                If txtPassword.CanFocus Then
                    txtPassword.Focus()
                End If
                Return False
            ElseIf String.Compare(txtPassword.Text.Trim, txtConfirmPassword.Text.Trim, False, Globalization.CultureInfo.InvariantCulture) <> 0 Then
                MessageBox.Show(My.Resources.db, My.Resources.ew, MessageBoxButtons.OK, MessageBoxIcon.Information)
                If txtPassword.CanFocus Then
                    txtPassword.Focus()
                End If
                Return False
            Else
                Return True
            End If

        End Function

    End Class
End Namespace
