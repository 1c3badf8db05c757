Namespace My.Resources
    ''' <summary>The strings of Resource1.resx.</summary>
    Friend Class Resource1
        Private Shared ReadOnly Manager As New Global.System.Resources.ResourceManager("Resource1", GetType(Resource1).Assembly)

        Friend Shared ReadOnly Property ET3HTTPServSettings As String
            Get
                Return Manager.GetString("ET3HTTPServSettings")
            End Get
        End Property
    End Class
End Namespace
