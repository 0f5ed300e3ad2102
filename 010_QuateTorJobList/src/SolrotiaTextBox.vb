' Wraps TextBox1 so the committed value lives in _text and the color in _foreColor. While
' unfocused, an empty value with MultipleValues set shows a localized placeholder in gray. Enter
' loads the stored value into the inner box and focuses it. Leave commits the typed text and
' redraws through TextBoxSetText and TextBoxSetColor. TextChanged is raised only for edits made
' while the inner box has focus, with _noChangeEvent masking assignments made from code.
Option Strict On
Imports System.Windows.Forms
Imports QuateTor.JobList.My.Resources

Public Class SolrotiaTextBox

    '--------------
    '---variables---
    '--------------
    Dim _foreColor As System.Drawing.Color = MyBase.ForeColor
    Dim _multipleValues As Boolean = False
    ''' <summary>
    ''' Set around writes to TextBox1.Text made from code, so TextBox1_TextChanged does not forward
    ''' them.
    ''' </summary>
    Dim _noChangeEvent As Boolean = False
    Dim _text As String = MyBase.Text.ToString()
    '--------------
    '---event----
    '--------------
    Public Event TextChanged(sender As Object, e As EventArgs)
    '--------------
    '---properties---
    '--------------
    Public Overrides Property Text() As String
        Get
            ' Returns the live text while editing and the stored value otherwise, so the
            ' placeholder never reads back as the value.
            If TextBox1.Focused Then
                Text = TextBox1.Text
            Else
                Text = _text
            End If
        End Get
        Set(ByVal value As String)
            _text = value
            ' Example: Text = "" with MultipleValues True and no focus shows the gray placeholder,
            ' while Text still returns "".
            If TextBox1.Focused _
                OrElse Not String.IsNullOrEmpty(_text) Then
                TextBox1.Text = value
                TextBoxSetColor()
            ElseIf String.IsNullOrEmpty(_text) Then
                If MultipleValues Then
                    TextBoxSetText()
                Else
                    TextBox1.Text = value
                End If
            End If
        End Set
    End Property
    Public Overrides Property ForeColor() As Color
        Get
            Return _foreColor
        End Get
        Set(ByVal value As Color)
            _foreColor = value
            If Focused() Then
                TextBox1.ForeColor = value
            ElseIf String.IsNullOrEmpty(_text) Then
                If MultipleValues Then
                    TextBoxSetColor()
                Else
                    TextBox1.ForeColor = value
                End If
            Else
                TextBox1.ForeColor = value
            End If
        End Set
    End Property
    Public Property MultipleValues() As Boolean
        Get
            Return _multipleValues
        End Get
        Set(ByVal value As Boolean)
            _multipleValues = value
            If Not Focused() Then
                TextBoxSetText()
            End If
        End Set
    End Property
    '--------------
    '---methods---
    '--------------
    Private Sub SolrotiaTextBox_Enter(sender As Object, e As EventArgs) Handles Me.Enter
        ' The stored value replaces any placeholder, and the flag keeps this assignment from being
        ' reported as an edit.
        _noChangeEvent = True
        TextBox1.Text = _text
        _noChangeEvent = False
        TextBox1.ForeColor = _foreColor
        TextBox1.Focus()
    End Sub
    Private Sub SolrotiaTextBox_Leave(sender As Object, e As EventArgs) Handles Me.Leave
        ' Commits the typed text before redrawing, so a box emptied by the user turns into the
        ' placeholder on leaving.
        _text = TextBox1.Text
        TextBoxSetText()
    End Sub
    Private Sub TextBoxSetText()
        If String.IsNullOrEmpty(_text) Then
            If MultipleValues Then
                _noChangeEvent = True
                TextBox1.Text = Language.SolrotiaTextBox_MultipleValues
                _noChangeEvent = False
            Else
                TextBox1.Text = _text
            End If
        Else
            TextBox1.Text = _text
        End If
        TextBoxSetColor()
    End Sub
    Private Sub TextBoxSetColor()
        If String.IsNullOrEmpty(_text) Then
            If MultipleValues Then
                TextBox1.ForeColor = Color.Gray
            Else
                TextBox1.ForeColor = _foreColor
            End If
        Else
            TextBox1.ForeColor = _foreColor
        End If
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        ' The focus test drops assignments made while unfocused, and the flag covers those made
        ' while focus is already inside.
        If TextBox1.Focused AndAlso
           Not _noChangeEvent Then
            RaiseEvent TextChanged(Me, e)
        End If
    End Sub
End Class
