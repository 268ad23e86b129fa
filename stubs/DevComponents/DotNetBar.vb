' Stand-in for the DevComponents DotNetBar controls used by the designers (namespace
' DevComponents.DotNetBar): plain WinForms subclasses, with only the members the code sets or
' reads. The style holders (ElementStyle, ItemStyle, ColorEx) just hold the values; nothing is
' drawn from them. ButtonItem and ExplorerBarGroupItem are components, not controls: the
' ExplorerBar shows each group as a title and each visible item as a plain Button whose click
' raises the item's Click.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace DevComponents.DotNetBar

    Public Enum eBorderType
        SingleLine
        RaisedInner
    End Enum

    Public Enum eButtonColor
        OrangeWithBackground
    End Enum

    Public Enum eButtonStyle
        ImageAndText
    End Enum

    Public Enum eCheckBoxPosition
        Right
    End Enum

    Public Enum eColorSchemePart
        BarBackground
        BarBackground2
        BarDockedBorder
        PanelBackground
        PanelBackground2
        PanelText
        PanelBorder
        ItemText
        ExplorerBarBackground
        ExplorerBarBackground2
    End Enum

    Public Enum eCornerType
        Rounded
    End Enum

    Public Enum eDotNetBarStyle
        Office2007
        StyleManagerControlled
    End Enum

    Public Enum eExplorerBarStockStyle
        BlueSpecial
    End Enum

    Public Enum eHotTrackingStyle
        Color
    End Enum

    Public Enum ePersonalizedMenus
        DisplayOnClick
    End Enum

    Public Enum eShortcut
        F2
        AltDown
    End Enum

    Public Enum eStyleBorderType
        Solid
    End Enum

    Public Enum eStyleTextAlignment
        Center
    End Enum

    ' Valores de estilo que asignan los disenadores; solo se guardan.
    Public Class ElementStyle
        Public Property [Class] As String = ""
        Public Property TextAlignment As eStyleTextAlignment
        Public Property BackColor As Color
        Public Property BackColor2 As Color
        Public Property BackColorSchemePart As eColorSchemePart
        Public Property BackColor2SchemePart As eColorSchemePart
        Public Property BackColorGradientAngle As Integer
        Public Property BorderTop As eStyleBorderType
        Public Property BorderBottom As eStyleBorderType
        Public Property BorderLeft As eStyleBorderType
        Public Property BorderRight As eStyleBorderType
        Public Property BorderTopWidth As Integer
        Public Property BorderBottomWidth As Integer
        Public Property BorderLeftWidth As Integer
        Public Property BorderRightWidth As Integer
        Public Property BorderColor As Color
        Public Property BorderTopColorSchemePart As eColorSchemePart
        Public Property CornerDiameter As Integer
        Public Property CornerTypeTopLeft As eCornerType
        Public Property CornerTypeTopRight As eCornerType
        Public Property TextColor As Color
    End Class

    Public Class ColorEx
        Public Property ColorSchemePart As eColorSchemePart
    End Class

    ' Estilo de ExpandablePanel (Style y TitleStyle); solo se guardan los valores.
    Public Class ItemStyle
        Public Property Alignment As StringAlignment
        Public Property Border As eBorderType
        Public Property GradientAngle As Integer
        Public ReadOnly Property BackColor1 As New ColorEx
        Public ReadOnly Property BackColor2 As New ColorEx
        Public ReadOnly Property BorderColor As New ColorEx
        Public ReadOnly Property ForeColor As New ColorEx
    End Class

    Public Class MarkupLinkClickEventArgs
        Inherits EventArgs
    End Class

    Public Class LabelX
        Inherits Label

        Public Property TextLineAlignment As StringAlignment
        Public Property WordWrap As Boolean
    End Class

    Public Class ButtonX
        Inherits Button

        Public Property ColorTable As eButtonColor
        Public Property ImageFixedSize As Size
    End Class

    Public Class ExpandablePanel
        Inherits Panel

        Public Property CanvasColor As Color
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public Property TitleText As String = ""
        Public ReadOnly Property Style As New ItemStyle
        Public ReadOnly Property TitleStyle As New ItemStyle
    End Class

    ' Lista de items (ExplorerBar.Groups, BaseItem.SubItems); avisa cuando se agrega uno.
    Public Class SubItemsCollection
        Inherits Collection(Of BaseItem)

        Friend Event Cambio As EventHandler

        Public Sub AddRange(ByVal items As BaseItem())
            For Each item As BaseItem In items
                Add(item)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As BaseItem)
            MyBase.InsertItem(index, item)
            RaiseEvent Cambio(Me, EventArgs.Empty)
        End Sub
    End Class

    ' Item de menu: no es un control; la ExplorerBar que lo contiene lo muestra.
    Public Class BaseItem
        Inherits Component

        Private sText As String = ""
        Private bVisible As Boolean = True
        Private bEnabled As Boolean = True

        Public Event Click As EventHandler
        ' Avisa a la ExplorerBar que cambio algo que se ve (Text, Visible, Enabled, Expanded).
        Friend Event Cambio As EventHandler

        Public Property Name As String = ""
        Public Property Cursor As Cursor
        Public ReadOnly Property SubItems As New SubItemsCollection

        Public Property Text As String
            Get
                Return sText
            End Get
            Set(ByVal value As String)
                sText = value
                pAvisarCambio()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return bVisible
            End Get
            Set(ByVal value As Boolean)
                bVisible = value
                pAvisarCambio()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return bEnabled
            End Get
            Set(ByVal value As Boolean)
                bEnabled = value
                pAvisarCambio()
            End Set
        End Property

        Protected Sub pAvisarCambio()
            RaiseEvent Cambio(Me, EventArgs.Empty)
        End Sub

        Friend Sub pClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class ButtonItem
        Inherits BaseItem

        Public Property ButtonStyle As eButtonStyle
        Public Property ForeColor As Color
        Public Property HotForeColor As Color
        Public Property HotFontUnderline As Boolean
        Public Property HotTrackingStyle As eHotTrackingStyle
        Public Property ImageSmall As Image
        Public Property PersonalizedMenus As ePersonalizedMenus
    End Class

    Public Class ExplorerBarGroupItem
        Inherits BaseItem

        Private bExpanded As Boolean

        Public ReadOnly Property BackStyle As New ElementStyle
        Public ReadOnly Property TitleStyle As New ElementStyle
        Public ReadOnly Property TitleHotStyle As New ElementStyle
        Public Property ExpandBackColor As Color
        Public Property ExpandBorderColor As Color
        Public Property ExpandForeColor As Color
        Public Property ExpandHotBackColor As Color
        Public Property ExpandHotBorderColor As Color
        Public Property ExpandHotForeColor As Color
        Public Property XPSpecialGroup As Boolean

        Public Property Expanded As Boolean
            Get
                Return bExpanded
            End Get
            Set(ByVal value As Boolean)
                bExpanded = value
                pAvisarCambio()
            End Set
        End Property
    End Class

    ' Muestra cada grupo como un titulo y, si el grupo esta expandido, un Button por cada
    ' item visible; el click del Button levanta el Click del item.
    Public Class ExplorerBar
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly oControles As New Dictionary(Of BaseItem, Control)

        Public ReadOnly Property BackStyle As New ElementStyle
        Public Property GroupImages As ImageList
        Public Property Images As ImageList
        Public Property StockStyle As eExplorerBarStockStyle
        Public ReadOnly Property Groups As New SubItemsCollection

        Public Sub New()
            AddHandler Groups.Cambio, AddressOf pArmar
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            pUbicar()
        End Sub

        ' Crea el control de cada grupo o item nuevo.
        Private Sub pArmar(ByVal sender As Object, ByVal e As EventArgs)
            For Each grupo As BaseItem In Groups
                If Not oControles.ContainsKey(grupo) Then
                    Dim titulo As New Label
                    titulo.Font = New Font(Me.Font, FontStyle.Bold)
                    titulo.TextAlign = ContentAlignment.MiddleLeft
                    oControles.Add(grupo, titulo)
                    Me.Controls.Add(titulo)
                    AddHandler grupo.Cambio, AddressOf pCambioItem
                    AddHandler grupo.SubItems.Cambio, AddressOf pArmar
                End If
                For Each item As BaseItem In grupo.SubItems
                    If Not oControles.ContainsKey(item) Then
                        Dim boton As New Button
                        boton.TextAlign = ContentAlignment.MiddleLeft
                        Dim itemBoton As BaseItem = item
                        AddHandler boton.Click, Sub(s As Object, a As EventArgs) itemBoton.pClick()
                        oControles.Add(item, boton)
                        Me.Controls.Add(boton)
                        AddHandler item.Cambio, AddressOf pCambioItem
                    End If
                Next
            Next
            pUbicar()
        End Sub

        Private Sub pCambioItem(ByVal sender As Object, ByVal e As EventArgs)
            pUbicar()
        End Sub

        ' Pone uno debajo del otro los titulos y los items visibles, con su Text y Enabled.
        Private Sub pUbicar()
            Dim y As Integer = 4
            Dim ancho As Integer = Math.Max(ClientSize.Width - 8, 40)
            For Each grupo As BaseItem In Groups
                Dim titulo As Control = oControles(grupo)
                titulo.Text = grupo.Text
                titulo.Visible = grupo.Visible
                If grupo.Visible Then
                    titulo.SetBounds(4, y, ancho, titulo.Font.Height + 8)
                    y += titulo.Height + 2
                End If
                Dim abierto As Boolean = grupo.Visible AndAlso (Not TypeOf grupo Is ExplorerBarGroupItem OrElse DirectCast(grupo, ExplorerBarGroupItem).Expanded)
                For Each item As BaseItem In grupo.SubItems
                    Dim boton As Control = oControles(item)
                    boton.Text = item.Text
                    boton.Enabled = item.Enabled
                    If item.Cursor IsNot Nothing Then boton.Cursor = item.Cursor
                    ' Se decide con el item: boton.Visible se lee False mientras el form no se ve.
                    Dim visible As Boolean = abierto AndAlso item.Visible
                    boton.Visible = visible
                    If visible Then
                        Dim alto As Integer = TextRenderer.MeasureText(item.Text, boton.Font, New Size(ancho - 24, 0), TextFormatFlags.WordBreak).Height + 10
                        boton.SetBounds(16, y, ancho - 12, Math.Max(alto, 24))
                        y += boton.Height + 2
                    End If
                Next
                y += 8
            Next
        End Sub

        ' Los titulos y botones los ubica pUbicar segun el tamano de la barra; el autoescalado del
        ' form no los escala despues (los botones quedarian mas bajos de lo que Mono necesita para
        ' dibujar el texto).
        Protected Overrides ReadOnly Property ScaleChildren As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            pUbicar()
        End Sub
    End Class

End Namespace
