' Stand-in for the Infragistics WPF editors (Infragistics.Windows.Editors), which cannot be had
' here: only the members that DALLAVIK uses.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup

<Assembly: XmlnsDefinition("http://infragistics.com/Editors", "Infragistics.Windows.Editors")>

Namespace Windows.Editors

    ''' <summary>
    ''' A date editor: its value, valid when it is empty or a date. Not a control here, so that the
    ''' code that only takes one as a parameter also runs where WPF is missing.
    ''' </summary>
    Public Class XamDateTimeEditor
        Public Property Value As Object

        Public ReadOnly Property IsValueValid As Boolean
            Get
                Return Value Is Nothing OrElse IsDBNull(Value) OrElse IsDate(Value)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A combo box whose DropDownClosed event is a routed-event handler.
    ''' </summary>
    Public Class XamComboEditor
        Inherits ComboBox

        Public Shadows Event DropDownClosed As RoutedEventHandler

        Protected Overrides Sub OnDropDownClosed(e As EventArgs)
            MyBase.OnDropDownClosed(e)
            RaiseEvent DropDownClosed(Me, New RoutedEventArgs())
        End Sub
    End Class

End Namespace
