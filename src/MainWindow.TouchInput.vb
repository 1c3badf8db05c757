Imports System.Timers
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Threading
Imports System.Windows.Threading

Namespace Brirezo
Partial Public Class MainWindow
    Inherits System.Windows.Window

    Private Overflow As Integer
    Private TravelNex As Integer

    ''' <summary>
    ''' Runs only once Load is True. Each press moves the patient list's page (Countercz) one step,
    ''' back for ImaPre and forward for ImaNext, and then redraws the list at the new position.
    ''' </summary>
    Private Sub TravelNexPre_Down(ByVal sender As Image, ByVal e As EventArgs)

        If Load Then


            If sender.Name = "ImaPre" Then
                Countercz -= 1

                ImaPre.Visibility = Windows.Visibility.Visible
            ElseIf sender.Name = "ImaNext" Then
                Countercz += 1
            End If


            ' Cleared as a new list clears it, so the previous page's tiles and names are taken off.
            Dim thePatients = listPatientData
            listPatientData = Nothing
            PatientsDataFinished(thePatients)

        End If


    End Sub

    Private Sub MainWindow_Down(ByVal sender As Object, e As EventArgs)
        Dim Translate As Boolean
        Dim eve As System.Windows.Input.MouseEventArgs
        Dim ttt As String
        Dim eveT As System.Windows.Input.TouchEventArgs
        Try

            If isTouch Then
                ' The cast follows isTouch rather than the actual argument type, so
                ' a mismatched event raises InvalidCastException and is shown through MsgShow.
                eveT = CType(e, System.Windows.Input.TouchEventArgs)
                ttt = eveT.Source.Name
            Else
                eve = CType(e, System.Windows.Input.MouseEventArgs)
                ttt = eve.Source.Name
            End If

            If ttt = theScrollViewer.Name And tim.Enabled = True Then
            ElseIf ttt = theScrollViewer.Name And tim.Enabled = False Then

            End If

            Overflow = 0
            ' NullCount is Shared, so clearing it here resets the idle count for every MainWindow,
            ' not only this one.
            NullCount = 0

            HintCan_.Visibility = Windows.Visibility.Hidden

            If Translate Then
                If isTouch Then
                    eveT.Handled = True
                Else
                    eve.Handled = True
                End If
            End If

        Catch ex As Exception
            ' The prefix marks this handler as the source.
            MsgShow("mainwindow down:" & ex.Message, True, MsgBoxStyle.Exclamation, "", ErrorLogger.GetErrorLine(ex, 0, ""))
        End Try
    End Sub
End Class
End Namespace
