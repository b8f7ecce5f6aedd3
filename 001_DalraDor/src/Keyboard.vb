' Provides an on-screen keyboard whose buttons feed text to the input events inherited from
' KeyInputBase. Each character button carries a numeric Tag that matches an intKeyID in the
' m_akkKeys table. A click looks the key up through GetKey and raises OnInput with the string
' chosen by the current shift and caps state. Enter and Backspace are recognised by button
' identity and raise their own events. The shift and caps check boxes share that state with
' SetShiftMode, which relabels the tagged buttons in tlpLayout so their captions match what a
' click would send.
Option Explicit On
Option Strict On
Public Class Keyboard
    Inherits KeyInputBase

    ''' <summary>
    ''' Maps straight onto the Backspace button's Enabled flag, so turning it off also stops user
    ''' clicks from reaching OnInputBackspace.
    ''' </summary>
    Public Overrides Property EnableBackspace() As Boolean
        Get
            Return butBackspace.Enabled
        End Get
        Set(ByVal value As Boolean)
            butBackspace.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Maps straight onto the Enter button's Enabled flag, so turning it off also stops user clicks
    ''' from reaching OnInputEnter.
    ''' </summary>
    Public Overrides Property EnableEnter() As Boolean
        Get
            Return butEnter.Enabled
        End Get
        Set(ByVal value As Boolean)
            butEnter.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' One handler serves every key button. Enter and Backspace are matched by reference before any
    ''' Tag lookup, so their table entries are never consulted here. A button whose entry has
    ''' blnOutputsChar False, or whose Tag matches no entry, produces no input.
    ''' </summary>
    Private Sub butKeypad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butEnter.Click, but27.Click, but26.Click, but25.Click, but24.Click, but23.Click, but22.Click, but21.Click, but20.Click, but41.Click, butBackspace.Click, but32.Click, but31.Click, but30.Click, but39.Click, but38.Click, but37.Click, but36.Click, but35.Click, but34.Click, but33.Click, but44.Click, but66.Click, but65.Click, but64.Click, but63.Click, but62.Click, but61.Click, but60.Click, but50.Click, but49.Click, but48.Click, but47.Click, but46.Click, but45.Click, but54.Click, but53.Click, but52.Click, but51.Click, but59.Click, but58.Click, but57.Click, but16.Click, but19.Click, but18.Click, but17.Click, but71.Click, but42.Click, but40.Click, but15.Click, butTab.Click
        Dim butPressed As Button
        Dim keyPressed As KeyboardKey

        butPressed = DirectCast(sender, Button)

        If butPressed Is butEnter Then
            OnInputEnter()
        ElseIf butPressed Is butBackspace Then
            OnInputBackspace()
        Else
            keyPressed = GetKey(CInt(butPressed.Tag))
            ' Only the left shift box is read, because the CheckedChanged handlers keep the right
            ' one equal to it. Shift is not cleared after a character is sent, so it stays on
            ' until the user unchecks it.
            If (keyPressed.blnOutputsChar) Then
                ' Output char to the interface component
                Dim strChar As String
                strChar = keyPressed.GetChar(chkLShift.Checked, chkCaps.Checked)
                OnInput(strChar)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Describes one key. Its ID matches a button's Tag, and the four strings are the outputs for
    ''' each combination of shift and caps lock.
    ''' </summary>
    Private Structure KeyboardKey
        Public intKeyID As Integer
        Public blnOutputsChar As Boolean
        Public strNormal As String
        Public strShift As String
        Public strCaps As String
        Public strShiftCaps As String

        ''' <summary>
        ''' Single-string form for keys that look the same in every mode, such as Backspace or
        ''' Space.
        ''' </summary>
        Public Sub New(ByVal intKeyID As Integer, ByVal blnOutputsChar As Boolean, ByVal strNormal As String)
            Me.intKeyID = intKeyID
            Me.blnOutputsChar = blnOutputsChar
            Me.strNormal = strNormal
            strShift = strNormal
            strCaps = strNormal
            strShiftCaps = strNormal
        End Sub

        ''' <summary>
        ''' Two-string form for symbol keys, where caps lock is ignored: caps alone gives strNormal,
        ''' and shift with caps gives strShift. For example, key 16 yields "1" with caps and "!"
        ''' with shift plus caps.
        ''' </summary>
        Public Sub New(ByVal intKeyID As Integer, ByVal blnOutputsChar As Boolean, ByVal strNormal As String, _
                       ByVal strShift As String)
            Me.intKeyID = intKeyID
            Me.blnOutputsChar = blnOutputsChar
            Me.strNormal = strNormal
            Me.strShift = strShift
            strCaps = strNormal
            strShiftCaps = strShift
        End Sub

        Public Sub New(ByVal intKeyID As Integer, ByVal blnOutputsChar As Boolean, ByVal strNormal As String, _
                       ByVal strShift As String, ByVal strCaps As String, ByVal strShiftCaps As String)
            Me.intKeyID = intKeyID
            Me.blnOutputsChar = blnOutputsChar
            Me.strNormal = strNormal
            Me.strShift = strShift
            Me.strCaps = strCaps
            Me.strShiftCaps = strShiftCaps
        End Sub

        ''' <summary>
        ''' Picks one of the four strings from the two flags. Letters use the six-string form, with
        ''' shift and caps cancelling each other: key 30 gives "q" unshifted, "Q" with either
        ''' modifier, and "q" with both.
        ''' </summary>
        Public Function GetChar(ByVal blnShifted As Boolean, ByVal blnCapsLock As Boolean) As String
            If blnShifted = False AndAlso blnCapsLock = False Then
                Return strNormal
            ElseIf blnShifted = True AndAlso blnCapsLock = False Then
                Return strShift
            ElseIf blnShifted = False Then
                If blnCapsLock = True Then Return strCaps
            ElseIf blnShifted = True Then
                If blnCapsLock = True Then Return strShiftCaps
            End If

            Return Nothing
        End Function
    End Structure

    ''' <summary>
    ''' Lookup table searched by GetKey. IDs are matched by value, not by array position. Entries
    ''' with blnOutputsChar False still supply the caption that SetShiftMode writes onto their
    ''' button.
    ''' </summary>
    Private m_akkKeys() As KeyboardKey = { _
        New KeyboardKey(15, True, "`", "~"), _
        New KeyboardKey(16, True, "1", "!"), _
        New KeyboardKey(17, True, "2", "@"), _
        New KeyboardKey(18, True, "3", "#"), _
        New KeyboardKey(19, True, "4", "$"), _
        New KeyboardKey(20, True, "5", "%"), _
        New KeyboardKey(21, True, "6", "^"), _
        New KeyboardKey(22, True, "7", "&"), _
        New KeyboardKey(23, True, "8", "*"), _
        New KeyboardKey(24, True, "9", "("), _
        New KeyboardKey(25, True, "0", ")"), _
        New KeyboardKey(26, True, "-", "_"), _
        New KeyboardKey(27, True, "=", "+"), _
        New KeyboardKey(28, False, "Backspace"), _
        New KeyboardKey(29, False, "Tab"), _
        New KeyboardKey(30, True, "q", "Q", "Q", "q"), _
        New KeyboardKey(31, True, "w", "W", "W", "w"), _
        New KeyboardKey(32, True, "e", "E", "E", "e"), _
        New KeyboardKey(33, True, "r", "R", "R", "r"), _
        New KeyboardKey(34, True, "t", "T", "T", "t"), _
        New KeyboardKey(35, True, "y", "Y", "Y", "y"), _
        New KeyboardKey(36, True, "u", "U", "U", "u"), _
        New KeyboardKey(37, True, "i", "I", "I", "i"), _
        New KeyboardKey(38, True, "o", "O", "O", "o"), _
        New KeyboardKey(39, True, "p", "P", "P", "p"), _
        New KeyboardKey(40, True, "[", "{"), _
        New KeyboardKey(41, True, "]", "}"), _
        New KeyboardKey(42, True, "\", "|"), _
        New KeyboardKey(43, False, "Caps"), _
        New KeyboardKey(44, True, "a", "A", "A", "a"), _
        New KeyboardKey(45, True, "s", "S", "S", "s"), _
        New KeyboardKey(46, True, "d", "D", "D", "d"), _
        New KeyboardKey(47, True, "f", "F", "F", "f"), _
        New KeyboardKey(48, True, "g", "G", "G", "g"), _
        New KeyboardKey(49, True, "h", "H", "H", "h"), _
        New KeyboardKey(50, True, "j", "J", "J", "j"), _
        New KeyboardKey(51, True, "k", "K", "K", "k"), _
        New KeyboardKey(52, True, "l", "L", "L", "l"), _
        New KeyboardKey(53, True, ";", ":"), _
        New KeyboardKey(54, True, "'", """"), _
        New KeyboardKey(55, False, "Enter"), _
        New KeyboardKey(56, False, "SHIFT"), _
        New KeyboardKey(57, True, "z", "Z", "Z", "z"), _
        New KeyboardKey(58, True, "x", "X", "X", "x"), _
        New KeyboardKey(59, True, "c", "C", "C", "c"), _
        New KeyboardKey(60, True, "v", "V", "V", "v"), _
        New KeyboardKey(61, True, "b", "B", "B", "b"), _
        New KeyboardKey(62, True, "n", "N", "N", "n"), _
        New KeyboardKey(63, True, "m", "M", "M", "m"), _
        New KeyboardKey(64, True, ",", "<"), _
        New KeyboardKey(65, True, ".", ">"), _
        New KeyboardKey(66, True, "/", "?"), _
        New KeyboardKey(67, False, "SHIFT"), _
        New KeyboardKey(71, True, " ") _
        }

    ''' <summary>
    ''' Mirrors the state onto the other shift box. Assigning the value a box already has does not
    ''' raise CheckedChanged again, so the pair settles after one round. SetShiftMode may still run
    ''' twice for a single toggle.
    ''' </summary>
    Private Sub chkLShift_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLShift.CheckedChanged
        chkRShift.Checked = chkLShift.Checked
        SetShiftMode(chkLShift.Checked, chkCaps.Checked)
    End Sub

    Private Sub chkRShift_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRShift.CheckedChanged
        chkLShift.Checked = chkRShift.Checked
        SetShiftMode(chkRShift.Checked, chkCaps.Checked)
    End Sub

    ''' <summary>
    ''' A caps change only relabels the keys; the shift boxes are left as they are.
    ''' </summary>
    Private Sub chkCaps_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCaps.CheckedChanged
        SetShiftMode(chkLShift.Checked, chkCaps.Checked)
    End Sub

    ''' <summary>
    ''' Walks only the direct children of tlpLayout, so buttons placed elsewhere keep their
    ''' captions. Buttons without a numeric Tag are skipped, as are those whose Tag has no table
    ''' entry, for which GetKey returns ID -1.
    ''' </summary>
    Private Sub SetShiftMode(ByVal blnShifted As Boolean, ByVal blnCapsLock As Boolean)
        Dim objControl As Object
        Dim butCtrl As Button
        Dim keyCtrl As KeyboardKey

        For Each objControl In tlpLayout.Controls
            If TypeOf objControl Is Button = True Then
                butCtrl = DirectCast(objControl, Button)
                If butCtrl.Tag IsNot Nothing AndAlso IsNumeric(butCtrl.Tag) = True Then
                    keyCtrl = GetKey(CInt(butCtrl.Tag))
                    If keyCtrl.intKeyID >= 0 Then
                        ' A Button treats a single ampersand as a mnemonic marker and hides it.
                        ' The "&" from shifted key 22 is therefore written as "&&" so that it
                        ' shows literally.
                        If keyCtrl.GetChar(blnShifted, blnCapsLock) = "&" Then
                            butCtrl.Text = "&&"
                        Else
                            butCtrl.Text = keyCtrl.GetChar(blnShifted, blnCapsLock)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Linear search by ID, in which the first matching entry wins. When nothing matches it returns
    ''' a sentinel with ID -1, blnOutputsChar False and an empty string, which callers test for
    ''' instead of handling an exception.
    ''' </summary>
    Private Function GetKey(ByVal intKeyID As Integer) As KeyboardKey
        Dim kkTest As KeyboardKey
        For Each kkTest In m_akkKeys
            If kkTest.intKeyID = intKeyID Then Return kkTest
        Next
        Return New KeyboardKey(-1, False, "")
    End Function
End Class
