Option Strict Off
Option Explicit On

Imports Dravarel.MGDS

Module afuncs

    ''' <summary>
    ''' Declares the attribute mnemonics that AttData writes and GetAttData reads, as text
    ''' attributes, where the drawing does not have them yet.
    ''' </summary>
    Public Sub funcDefineMnem()
        Dim names As New List(Of String)(New String() {"R*WN", "R*WW", "R*WH", "R*JW", "R*JT", "R*HD"})
        For i As Integer = 0 To 9
            names.Add("R*W" & i)
        Next
        Dim defn As String = String.Empty
        For Each name As String In names
            Try
                Cad.GetXMLAttrstyle(defn, name)
            Catch ex As ApiException
                Cad.GetXMLDoctype(defn, "TextMnemonic")
                Cad.SetXMLAttrstyle(defn & "<TextMnemonic Name='" & name & "' Prompt='" & name & "'/>")
            End Try
        Next
    End Sub

    ''' <summary>The direction of (x, y) in degrees, as the CAD program's axes angles take it.</summary>
    Public Function Atan2(ByVal x As Double, ByVal y As Double) As Double
        Return Math.Atan2(y, x) * 180.0# / Math.PI
    End Function

End Module
