''' <summary>
''' Project-wide string constants: several text delimiters of one or more characters, plus a line
''' feed.
''' </summary>
Module Constants
    Public Const EOM = ";"
    Public Const SEP = "^"
    Public Const LF = vbLf
    Public Const CMDSEP = "<D<"
    Public Const GCHT_DELIM = ","
End Module
