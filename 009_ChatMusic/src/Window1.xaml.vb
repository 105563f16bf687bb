''' <summary>
''' Gives Application an Info property that wraps the executing assembly's metadata in a new
''' AssemblyInfo on every read.
''' </summary>
Public Class Application

    Friend ReadOnly Property Info() As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        Get
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property
End Class
