' Loads a URL into a new, unshown WinForms WebBrowser and, when the document finishes loading,
' optionally notifies a module object, then unhooks and disposes the browser. The module to notify
' is kept in a field shared by every call, so a later call replaces an earlier one's target.
' Another handler deletes a temporary file and then prints the loaded page.
Imports Newtonsoft.Json
Imports PcPosClassLibrary
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports WpfPageTransitions
Imports Brirezo.MelriLioModule
Imports Newtonsoft.Json.Linq
Imports System.IO
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Windows.Threading
Imports System.Windows.Media.Animation

Namespace Brirezo
Partial Public Class MainWindow
    Inherits System.Windows.Window



    Sub PrintDocumentMashadJalvabex(browser As System.Windows.Forms.WebBrowser, e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)

        Dim OldLan = GetOSLanguage()
        Dim FileName = IO.Path.Combine(IO.Path.GetTempPath, "Test.prnt")
        If (IO.File.Exists(FileName)) Then
            IO.File.Delete(FileName)
        End If
        browser.Print()

    End Sub

    ''' <summary>
    ''' Late-bound target whose PrinterBrowserCompleted is invoked on load completion; Nothing skips
    ''' the notification.
    ''' </summary>
    Dim ModuleREF As Object = Nothing

    Sub PrintDocumentModuleCallback(browser As System.Windows.Forms.WebBrowser, e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        If ModuleREF IsNot Nothing Then
            ModuleREF.PrinterBrowserCompleted()
        End If
        ' Unhooking before disposing ties each browser instance to a single completed-document
        ' notification.
        RemoveHandler browser.DocumentCompleted, AddressOf PrintDocumentModuleCallback
        browser.Dispose()

    End Sub


    Sub BrowserWraper_CallPrinter(url As String)
        ' Cleared so the callback does not notify a module left over from an earlier overloaded
        ' call.
        ModuleREF = Nothing
        Dim web As New System.Windows.Forms.WebBrowser
        AddHandler web.DocumentCompleted, AddressOf PrintDocumentModuleCallback

        web.Navigate(url)
    End Sub

    Sub BrowserWraper_CallPrinter(url As String, [ModuleREF] As Object)
        Me.ModuleREF = [ModuleREF]
        Dim web As New System.Windows.Forms.WebBrowser
        AddHandler web.DocumentCompleted, AddressOf PrintDocumentModuleCallback
        web.Navigate(url)
    End Sub

End Class
End Namespace
