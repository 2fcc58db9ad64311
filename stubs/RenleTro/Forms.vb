' Stand-in for the RenleTro shared library's Windows Forms helpers (the maker's library cannot be
' had): only the members the project calls, written from its callers.

Namespace RenleTro.Windows.Forms

    ''' <summary>
    ''' A message box; the large-print one of the station is not rebuilt.
    ''' </summary>
    Public NotInheritable Class BigMessageBox
        Public Shared Function Show(Text As String, Caption As String, Buttons As MessageBoxButtons, Icon As MessageBoxIcon,
                                    DefaultButton As MessageBoxDefaultButton, Options As MessageBoxOptions) As DialogResult
            Return MessageBox.Show(Text, Caption, Buttons, Icon, DefaultButton, Options)
        End Function
    End Class

    ''' <summary>
    ''' Keeps a rule for each control it is given and checks the control's text against it.
    ''' </summary>
    Public Class FormValidator
        Private Enum Rule
            NotBlank
            IPAddress
        End Enum

        Private ReadOnly mRules As New Dictionary(Of Control, Rule)

        Public Delegate Sub MovingFocusToControlDelegate(Ctrl As Control)
        ''' <summary>
        ''' Raised when a control is found invalid, before the caller moves to it.
        ''' </summary>
        Public Event MovingFocusToControl As MovingFocusToControlDelegate

        ''' <summary>
        ''' Puts Value into the control and keeps the rule that it may not be blank.
        ''' </summary>
        Public Sub AddNotBlank(Ctrl As Control, Value As String)
            Ctrl.Text = Value
            mRules(Ctrl) = Rule.NotBlank
        End Sub

        ''' <summary>
        ''' Puts Value into the control and keeps the rule that it holds an IPv4 address.
        ''' </summary>
        Public Sub AddIPAddress(Ctrl As Control, Value As String)
            Ctrl.Text = Value
            mRules(Ctrl) = Rule.IPAddress
        End Sub

        Public Function IsControlValid(Ctrl As Control) As Boolean
            Dim _Rule As Rule
            If Not mRules.TryGetValue(Ctrl, _Rule) Then Return True
            Dim _Text As String = If(Ctrl.Text, "").Trim()
            Dim _Valid As Boolean
            If _Rule = Rule.NotBlank Then
                _Valid = _Text.Length > 0
            Else
                Dim _Parts() As String = _Text.Split("."c)
                Dim _Number As Integer
                _Valid = _Parts.Length = 4 AndAlso _Parts.All(Function(p) p.Length > 0 AndAlso p.Length <= 3 AndAlso
                    p.All(AddressOf Char.IsDigit) AndAlso Integer.TryParse(p, _Number) AndAlso _Number <= 255)
            End If
            If Not _Valid Then RaiseEvent MovingFocusToControl(Ctrl)
            Return _Valid
        End Function
    End Class

End Namespace

Namespace RenleTro

    ''' <summary>
    ''' The button that opens the station's touch keyboard. The keyboard belongs to the station's
    ''' own system and is not rebuilt: the button only keeps its settings.
    ''' </summary>
    Public Class OnScreenKeyboardButton
        Inherits UserControl

        Public Property FocusControl As Control

        Private mKeyboardLocation As Point

        Public Sub PositionKeyboard(X As Integer, Y As Integer)
            mKeyboardLocation = New Point(X, Y)
        End Sub
    End Class

End Namespace
