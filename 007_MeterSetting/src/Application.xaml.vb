''' <summary>
''' Exposes the running assembly's metadata through a new Visual Basic AssemblyInfo wrapper built on
''' each read.
''' </summary>
Class Application

  Friend ReadOnly Property Info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
    <DebuggerHidden()>
    Get
      Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
    End Get
  End Property

End Class
