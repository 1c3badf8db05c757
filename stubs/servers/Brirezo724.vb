' Stand-in for the REST bus server of Brirezo724Module (/brirezo724/). The module's routes, verbs and
' JSON field names are setting texts that the source does not hold (HiddenText tokens "T" and the
' SettingIndex number), so this answers under those tokens: sign-in (T1), cities (T7), routes (T21),
' from data/brirezo724.xml. Replies are JSON; the module wraps them in two more setting texts before
' reading them.
Imports System.Web.Script.Serialization

Namespace StandIn
    Public Class Brirezo724
        Implements IBackend

        Private ReadOnly Data As XElement = Seed("brirezo724.xml")
        ''' <summary>Sessions handed out by sign-in.</summary>
        Public Shared ReadOnly Sessions As New List(Of String)

        Public Function Handle(ctx As HttpListenerContext, body As String) As Boolean Implements IBackend.Handle
            Dim path = ctx.Request.Url.AbsolutePath
            If Not path.StartsWith("/brirezo724/") Then Return False
            Dim rows As IEnumerable(Of Dictionary(Of String, String))
            Select Case path.Substring("/brirezo724/".Length)
                Case "T1"
                    Sessions.Add(Guid.NewGuid().ToString("N"))
                    rows = {New Dictionary(Of String, String) From {{"T25", Sessions.Last()}}}
                Case "T7"
                    rows = Data.Elements("city").Select(Function(c) New Dictionary(Of String, String) From {{"T14", c.@code}, {"T33", c.@fa}, {"T10", c.@en}})
                Case "T21"
                    rows = Data.Elements("route").Select(Function(r) New Dictionary(Of String, String) From {{"T9", r.@city}, {"T38", r.@to}})
                Case Else
                    Return False
            End Select
            Reply(ctx, New JavaScriptSerializer().Serialize(rows), "application/json; charset=utf-8")
            Return True
        End Function
    End Class
End Namespace
