''' <summary>
''' The application's expiry check, made when the class is created. This build expires at the end
''' of 2025, the year shown in the window's title: after that the user is told and the program ends.
''' </summary>
Public Class ApplicationExpiryClass

    Private ReadOnly LastValidDate As Date = #12/31/2025#

    Public Sub New()

        If Now.ToUniversalTime.Date > LastValidDate Then
            MsgBox("This version of HFDL Active Frequencies has expired." & vbCrLf _
                 & "The program will now end.", MsgBoxStyle.Critical, "HFDL Active Frequencies v2.0.14")
            End
        End If

    End Sub

End Class
