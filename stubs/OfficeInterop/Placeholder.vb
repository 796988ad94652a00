Public Module Placeholder
End Module
