' Stands in for AxZKFPEngXControl.AxZKFPEngX, the ActiveX control of the desktop fingerprint
' reader that FormURU uses, with its event argument classes. A plain Control with no reader
' behind it: BeginEnroll enrols the template held in the file lector.txt of the clocks' folder
' (Dispositivos.MemoriaReloj.Carpeta: ALTEVEL_RELOJES, or "relojes" beside the exe). Shortly
' after BeginEnroll, on the UI thread (a WinForms timer), OnEnroll is raised: with the file,
' actionResult True and aTemplate its text (trimmed), which GetTemplate, GetTemplateAsString
' and EncodeTemplate give back; with no file, actionResult False. OnImageReceived,
' OnFingerTouching and OnFingerLeaving are declared and never raised; nothing is drawn.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms
Imports Dispositivos

Namespace AxZKFPEngXControl

    Public Class IZKFPEngXEvents_OnEnrollEvent
        Public actionResult As Boolean
        Public aTemplate As Object

        Public Sub New(ByVal actionResult As Boolean, ByVal aTemplate As Object)
            Me.actionResult = actionResult
            Me.aTemplate = aTemplate
        End Sub
    End Class

    Public Class IZKFPEngXEvents_OnImageReceivedEvent
    End Class

    Public Class AxZKFPEngX
        Inherits Control
        Implements ISupportInitialize

        Public Const cARCHIVO_LECTOR As String = "lector.txt"

        Private WithEvents tmrEnrolar As New Timer With {.Interval = 100}
        Private oPlantilla As Object

        Public Event OnEnroll(ByVal sender As Object, ByVal e As IZKFPEngXEvents_OnEnrollEvent)
        Public Event OnImageReceived(ByVal sender As Object, ByVal e As IZKFPEngXEvents_OnImageReceivedEvent)
        Public Event OnFingerTouching As EventHandler
        Public Event OnFingerLeaving As EventHandler

        Public Property OcxState As AxHost.State
        Public Property FPEngineVersion As String = "10"

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>0: the engine is ready.</summary>
        Public Function InitEngine() As Integer
            Return 0
        End Function

        Public Sub BeginEnroll()
            tmrEnrolar.Start()
        End Sub

        Public Sub EndEngine()
            tmrEnrolar.Stop()
        End Sub

        Private Sub tmrEnrolar_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrEnrolar.Tick
            tmrEnrolar.Stop()
            Dim sArchivo As String = Path.Combine(MemoriaReloj.Carpeta(), cARCHIVO_LECTOR)
            oPlantilla = Nothing
            If File.Exists(sArchivo) Then oPlantilla = File.ReadAllText(sArchivo).Trim
            RaiseEvent OnEnroll(Me, New IZKFPEngXEvents_OnEnrollEvent(oPlantilla IsNot Nothing, oPlantilla))
        End Sub

        Public Function GetTemplate() As Object
            Return oPlantilla
        End Function

        Public Function GetTemplateAsString() As String
            Return MemoriaReloj.TextoDe(oPlantilla)
        End Function

        Public Function EncodeTemplate(ByVal ASour As Object, ByRef ADest As String) As Boolean
            ADest = MemoriaReloj.TextoDe(ASour)
            Return True
        End Function

        ''' <summary>Would draw the last image in an ellipse; there is no image, so nothing is drawn.</summary>
        Public Sub PrintImageEllipseAt(ByVal hdc As Long, ByVal x As Long, ByVal y As Long, ByVal aWidth As Integer, ByVal aHeight As Integer, ByVal bkColor As Integer)
        End Sub

    End Class

End Namespace
