Imports System.Text
Imports System.IO
Imports System.Security.Cryptography
Imports ViewBox

''' <summary>
''' Keeps an admin password gate for the application as shared state: a protection flag and a
''' lowercase hex MD5 hash of the password. A Nothing hash means the state has not been loaded yet,
''' so each entry point first calls Read, which parses the AdminSettings entry of
''' ViewBoxSettings.IndividualSettings through Code. Clear resets to that unloaded state. Check
''' prompts for the password when protection is on. SetPassword and the Protection setter change
''' state in memory only, and Write stores it back in the same format: a one-character flag followed
''' by the hash.
''' </summary>
Friend NotInheritable Class AdminProtection

	''' <summary>
	''' Nothing marks the state as not yet loaded; an empty string marks it as loaded with no
	''' password.
	''' </summary>
	Private Shared _hash As String = Nothing
	Private Shared _protection As Boolean = False

	Public Sub New()
	End Sub

	Friend Shared Property Protection() As Boolean
		Get
			If _hash Is Nothing Then
				[Read]()
			End If
			Return _protection
		End Get
		Set(ByVal value As Boolean)
			_protection = value
		End Set
	End Property

	Friend Shared Function HashExists() As Boolean
		If _hash Is Nothing Then
			[Read]()
		End If
		Return Not String.IsNullOrEmpty(_hash)
	End Function

	Friend Shared Function Check(ByVal owner As IWin32Window) As Boolean
		If _hash Is Nothing Then
			[Read]()
		End If
		' When protected, the user gets up to three prompts: Cancel ends at once with False, and a
		' wrong entry shows a message and retries.
		If Protection Then
			Dim input As String = String.Empty
			' input is passed ByRef, so each retry shows the text typed before.
			For i As Integer = 1 To 3
				If InputBox(My.Resources.Language.Global_Title, My.Resources.Language.AdminProtection_EnterPassword, input, owner) = System.Windows.Forms.DialogResult.OK Then
					If _hash.Equals(GetPwdHash(input)) Then
						Return True
					Else
						MsgBox(My.Resources.Language.AdminProtection_WrongPassword, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
					End If
				Else
					Return False
				End If
			Next
			Return False
		End If
		Return True
	End Function

	Friend Shared Sub SetPassword(ByVal pwd As String)
		' Loading first keeps the stored protection flag, since a later Read would be skipped once
		' _hash is no longer Nothing.
		If _hash Is Nothing Then
			[Read]()
		End If
		_hash = GetPwdHash(pwd)
	End Sub

	Private Shared Function GetPwdHash(ByVal pwd As String) As String
		' A null or empty password gives an empty hash, which HashExists reports as no password;
		' otherwise the 16 MD5 bytes become 32 lowercase hex characters.
		Dim h As String = String.Empty
		If Not String.IsNullOrEmpty(pwd) Then
			Using hasher As MD5 = System.Security.Cryptography.MD5.Create()
				Dim encoder As New UTF8Encoding()
				Dim crpt() As Byte = encoder.GetBytes(pwd)
				Dim hash() As Byte = hasher.ComputeHash(crpt)
				Dim hb As New StringBuilder()
				For i As Integer = 0 To hash.Length - 1
					hb.Append(hash(i).ToString("x2"))
				Next
				h = hb.ToString()
			End Using
		End If
		Return h
	End Function

	Private Shared Sub [Read]()
		Code = ViewBoxSettings.IndividualSettings("AdminSettings")
	End Sub

	Public Shared Sub Clear()
		_hash = Nothing
		_protection = False
	End Sub

	Friend Shared Sub Write()
		If _hash Is Nothing Then
			[Read]()
		End If
		ViewBoxSettings.IndividualSettings("AdminSettings") = Code
	End Sub


	Private Shared Property Code() As String
		Get
			' For example, protection on with a password gives "1" followed by the 32 hex
			' characters, 33 characters in all.
			Return String.Format("{0}{1}", If(Protection, "1", "0"), _hash)
		End Get
		Set(ByVal value As String)
			If String.IsNullOrEmpty(value) Then
				_protection = False
				_hash = String.Empty
			Else
				' Only a leading "1" turns protection on; any other first character leaves it off.
				_protection = value.Substring(0, 1).Equals("1")
				_hash = value.Substring(1)
			End If
		End Set
	End Property

	Private Shared Function InputBox(ByVal title As String, ByVal promptText As String, ByRef value As String, ByVal owner As IWin32Window) As DialogResult
		Using inputForm As New Form()
			Using promptLabel As New Label(), inputTextBox As New TextBox(), buttonOk As New Button(), buttonCancel As New Button()

				promptLabel.Text = promptText
				promptLabel.SetBounds(9, 20, 372, 13)
				promptLabel.AutoSize = True

				inputTextBox.Text = value
				inputTextBox.PasswordChar = "*"c
				inputTextBox.SetBounds(12, 36, 372, 20)
				inputTextBox.Anchor = inputTextBox.Anchor Or AnchorStyles.Right

				buttonOk.Text = My.Resources.Language.Global_OK
				buttonOk.DialogResult = DialogResult.OK
				buttonOk.SetBounds(228, 72, 75, 23)
				buttonOk.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right

				buttonCancel.Text = My.Resources.Language.Global_Cancel
				buttonCancel.DialogResult = DialogResult.Cancel
				buttonCancel.SetBounds(309, 72, 75, 23)
				buttonCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right

				inputForm.Text = title
				inputForm.ClientSize = New System.Drawing.Size(396, 107)
				inputForm.Controls.AddRange(New Control() {promptLabel, inputTextBox, buttonOk, buttonCancel})
				' The width becomes the larger of 300 and the label's right edge plus 10; the
				' right-anchored buttons and text box follow the new edge.
				inputForm.ClientSize = New Size(Math.Max(300, promptLabel.Right + 10), inputForm.ClientSize.Height)
				inputForm.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
				inputForm.StartPosition = FormStartPosition.CenterParent
				inputForm.MinimizeBox = False
				inputForm.MaximizeBox = False
				inputForm.AcceptButton = buttonOk
				inputForm.CancelButton = buttonCancel

				Dim result As DialogResult = inputForm.ShowDialog(owner)
				' The text is copied back whether the user pressed OK or Cancel.
				value = inputTextBox.Text
				Return result
			End Using
		End Using
	End Function

End Class
