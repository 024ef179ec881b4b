''' <summary>
''' Implementers expose one parameterless Initialize method, which callers invoke to run their own
''' setup.
''' </summary>
Public Interface IPluginIntialize
  
    Sub Initialize()

End Interface
