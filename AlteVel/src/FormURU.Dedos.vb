Namespace AlteVel
Partial Public Class FormURU

    ''' <summary>
    ''' Finger names by finger index (cHuella.Dedo, the clocks' 0 to 9): left hand from little
    ''' finger to thumb, then right hand from thumb to little finger.
    ''' </summary>
    Private ReadOnly sNombresDedos() As String = {"Menique izquierdo", "Anular izquierdo", "Medio izquierdo", "Indice izquierdo", "Pulgar izquierdo", _
                                                 "Pulgar derecho", "Indice derecho", "Medio derecho", "Anular derecho", "Menique derecho"}

    ''' <summary>
    ''' The enrolled fingers by name, in the list's order, joined by ", " ("Indice derecho, Pulgar
    ''' derecho"). "" when the list is empty. An index with no name is shown as "Dedo n".
    ''' </summary>
    Public Function fDedosEnrolados(ByVal huellas As List(Of cHuella)) As String
        Dim sDedos As String = ""
        For Each oHuella As cHuella In huellas
            If sDedos.Length > 0 Then sDedos &= ", "
            If oHuella.Dedo >= 0 And oHuella.Dedo < sNombresDedos.Length Then
                sDedos &= sNombresDedos(oHuella.Dedo)
            Else
                sDedos &= "Dedo " & oHuella.Dedo
            End If
        Next
        Return sDedos
    End Function

    ''' <summary>
    ''' Fills the combo with the names of the fingers (index order) that have no template in the
    ''' list yet.
    ''' </summary>
    Public Sub pDedosNoEnrolados(ByVal huellas As List(Of cHuella), ByVal cbDedos As ComboBox)
        Dim bEnrolado As Boolean
        cbDedos.Items.Clear()
        For i As Integer = 0 To sNombresDedos.Length - 1
            bEnrolado = False
            For Each oHuella As cHuella In huellas
                If oHuella.Dedo = i Then bEnrolado = True
            Next
            If Not bEnrolado Then cbDedos.Items.Add(sNombresDedos(i))
        Next
    End Sub

    ''' <summary>
    ''' Finger index (0 to 9) of a finger name as the combo shows it; -1 for any other text.
    ''' </summary>
    Public Function fIndiceDedo(ByVal sDedo As String) As Integer
        Return Array.IndexOf(sNombresDedos, Trim(sDedo))
    End Function

End Class
End Namespace
