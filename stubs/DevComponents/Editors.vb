' Stand-in for the DevComponents DotNetBar editors used by the designers (namespaces
' DevComponents.Editors and DevComponents.Editors.DateTimeAdv): plain WinForms subclasses
' (IntegerInput: NumericUpDown, DateTimeInput: DateTimePicker), with only the members the code
' sets or reads; the style and button settings just hold values.
Imports System.ComponentModel

Namespace DevComponents.Editors

    Public Class InputButtonSettings
        Public Property Shortcut As DevComponents.DotNetBar.eShortcut
        Public Property Visible As Boolean
    End Class

    ' Entero sin tope: el valor que viene de la configuracion no sale del rango.
    Public Class IntegerInput
        Inherits NumericUpDown

        Public ReadOnly Property BackgroundStyle As New DevComponents.DotNetBar.ElementStyle
        Public ReadOnly Property ButtonFreeText As New InputButtonSettings
        Public Property ShowUpDown As Boolean

        Public Sub New()
            Minimum = Integer.MinValue
            Maximum = Integer.MaxValue
        End Sub

        Public Shadows Property Value As Integer
            Get
                Return CInt(MyBase.Value)
            End Get
            Set(ByVal value As Integer)
                MyBase.Value = value
            End Set
        End Property
    End Class

End Namespace

Namespace DevComponents.Editors.DateTimeAdv

    ' Los arreglos aceptan Nothing: el disenador les asigna resources.GetObject(...).
    Public Class MonthCalendarItem
        Public Property AnnuallyMarkedDates As Date()
        Public Property MarkedDates As Date()
        Public Property MonthlyMarkedDates As Date()
        Public Property WeeklyMarkedDays As DayOfWeek()
        Public ReadOnly Property BackgroundStyle As New DevComponents.DotNetBar.ElementStyle
        Public ReadOnly Property CommandsBackgroundStyle As New DevComponents.DotNetBar.ElementStyle
        Public ReadOnly Property NavigationBackgroundStyle As New DevComponents.DotNetBar.ElementStyle
        Public Property ClearButtonVisible As Boolean
        Public Property TodayButtonVisible As Boolean
        Public Property DisplayMonth As Date
        Public Property FirstDayOfWeek As DayOfWeek
    End Class

    ' El disenador lo usa como ISupportInitialize (BeginInit/EndInit).
    Public Class DateTimeInput
        Inherits DateTimePicker
        Implements ISupportInitialize

        Public ReadOnly Property BackgroundStyle As New DevComponents.DotNetBar.ElementStyle
        Public ReadOnly Property ButtonDropDown As New DevComponents.Editors.InputButtonSettings
        Public ReadOnly Property MonthCalendar As New MonthCalendarItem

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ' Como en .NET, el texto se lee como fecha de la cultura actual (Mono solo acepta el
        ' formato que muestra el control).
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                If String.IsNullOrEmpty(value) Then
                    MyBase.Text = value
                Else
                    MyBase.Value = Date.Parse(value, System.Globalization.CultureInfo.CurrentCulture)
                End If
            End Set
        End Property
    End Class

End Namespace
