' Wraps ComboBox1 in a user control that keeps the committed text and fore color in its own
' fields. While the control lacks focus, an empty value with MultipleValues set is shown as a
' localized placeholder in gray. Enter restores the stored text and color and moves focus inside.
' Leave saves the inner text to _text and then redraws through a one-shot timer. ComboBoxSetText
' and ComboBoxSetColor both decide what to show from the same two conditions: an empty _text and
' MultipleValues.
Option Strict On
Imports System.Windows.Forms
Imports QuateTor.JobList.My.Resources

Public Class SolrotiaComboBox

    '--------------
    '---variables---
    '--------------
    Dim _foreColor As System.Drawing.Color = MyBase.ForeColor
    Dim _multipleValues As Boolean = False
    ''' <summary>
    ''' Committed value, returned by Text whenever the inner box lacks focus, so the placeholder
    ''' string never reads back as the value.
    ''' </summary>
    Dim _text As String = MyBase.Text.ToString()
    ''' <summary>
    ''' Used by Leave to defer the redraw; Tick disables it, so it fires once per Leave.
    ''' </summary>
    Dim WithEvents _timerChangeDropDown As New System.Windows.Forms.Timer

    '--------------
    '---event----
    '--------------
    Public Event SelectedIndexChanged(sender As Object, e As EventArgs)
    '--------------
    '---properties---
    '--------------
    Public Overrides Property Text() As String
        Get
            ' Assigning to the property name sets the return value: the live inner text while
            ' editing, otherwise the stored one.
            If ComboBox1.Focused Then
                Text = ComboBox1.Text
            Else
                Text = _text
            End If
        End Get
        Set(ByVal value As String)
            _text = value
            ' Example: Text = "" with MultipleValues True and no focus shows the gray placeholder,
            ' while Text still returns "".
            If ComboBox1.Focused _
                OrElse Not String.IsNullOrEmpty(_text) Then
                ComboBox1.Text = value
                ComboBoxSetColor()
            ElseIf String.IsNullOrEmpty(_text) Then
                If MultipleValues Then
                    ComboBoxSetText()
                Else
                    ComboBox1.Text = value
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
            ' In the empty multiple-values state the placeholder stays gray, and the new color is
            ' only stored until real text appears or focus enters.
            If Focused() Then
                ComboBox1.ForeColor = value
            ElseIf String.IsNullOrEmpty(_text) Then
                If MultipleValues Then
                    ComboBoxSetColor()
                Else
                    ComboBox1.ForeColor = value
                End If
            Else
                ComboBox1.ForeColor = value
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
                ComboBoxSetText()
            End If
        End Set
    End Property

    Public ReadOnly Property Items As ComboBox.ObjectCollection
        Get
            Return ComboBox1.Items
        End Get
    End Property

    Public Property FlatStyle As FlatStyle
        Get
            Return ComboBox1.FlatStyle
        End Get
        Set(value As FlatStyle)
            ComboBox1.FlatStyle = value
        End Set
    End Property

    Public Property SelectedItem As Object
        Get
            Return ComboBox1.SelectedItem
        End Get
        Set(value As Object)
            ComboBox1.SelectedItem = value
            ' Keeps _text in step with the selection, so the next Enter or Leave does not restore
            ' an older value.
            _text = ComboBox1.Text
        End Set
    End Property

    Public Property FormattingEnabled As Boolean
        Get
            Return ComboBox1.FormattingEnabled
        End Get
        Set(value As Boolean)
            ComboBox1.FormattingEnabled = value
        End Set
    End Property

    Public Property DisplayMember As String
        Get
            Return ComboBox1.DisplayMember
        End Get
        Set(value As String)
            ComboBox1.DisplayMember = value
        End Set
    End Property

    '--------------
    '---methods---
    '--------------
    Private Sub SolrotiaComboBox_Enter(sender As Object, e As EventArgs) Handles Me.Enter
        ' Replaces any placeholder with the stored value before editing begins.
        ComboBox1.Text = _text
        ComboBox1.ForeColor = _foreColor
        ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox1.Focus()
    End Sub
    Private Sub SolrotiaComboBox_Leave(sender As Object, e As EventArgs) Handles Me.Leave
        ' After a 10 ms delay, the Tick handler applies the placeholder and any style switch once
        ' this Leave handler has returned; ComboBox1_Leave has already stored _text.
        _timerChangeDropDown.Interval = 10
        _timerChangeDropDown.Start()
    End Sub
    Private Sub ComboBox1_Enter(sender As Object, e As EventArgs) Handles ComboBox1.Enter
    End Sub
    Private Sub ComboBox1_Leave(sender As Object, e As EventArgs) Handles ComboBox1.Leave
        _text = ComboBox1.Text
    End Sub
    Private Sub _timerChangeDropDown_Tick(sender As Object, e As EventArgs) Handles _timerChangeDropDown.Tick
        _timerChangeDropDown.Enabled = False
        ComboBoxSetText()
    End Sub
    Private Sub ComboBoxSetText()
        If String.IsNullOrEmpty(_text) Then
            If MultipleValues Then
                ' A DropDownList box only shows text matching an item, so the style changes to
                ' DropDown for the placeholder; Enter switches it back.
                If ComboBox1.DropDownStyle <> ComboBoxStyle.DropDown Then
                    ComboBox1.DropDownStyle = ComboBoxStyle.DropDown
                End If
                ComboBox1.Text = Language.SolrotiaTextBox_MultipleValues
            Else
                ComboBox1.Text = _text
            End If
        Else
            ComboBox1.Text = _text
        End If
        ComboBoxSetColor()
    End Sub
    Private Sub ComboBoxSetColor()
        If String.IsNullOrEmpty(_text) Then
            If MultipleValues Then
                ComboBox1.ForeColor = Color.Gray
            Else
                ComboBox1.ForeColor = _foreColor
            End If
        Else
            ComboBox1.ForeColor = _foreColor
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Only changes made while the inner box has focus are forwarded; changes caused from code
        ' while unfocused raise nothing.
        If (ComboBox1.Focused) Then
            RaiseEvent SelectedIndexChanged(Me, e)
        End If
    End Sub
End Class
