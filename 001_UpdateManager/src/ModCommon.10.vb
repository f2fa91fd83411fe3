Partial Module ModCommon
End Module
