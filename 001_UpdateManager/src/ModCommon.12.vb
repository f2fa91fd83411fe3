Imports System.Reflection
Imports System.Math
Imports System.IO.Compression

Partial Module ModCommon
End Module
