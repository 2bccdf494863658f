' Holds shared handler instances, created once per application domain, so every caller reaches the
' same data, screen, CSV and print handlers.
Namespace Common

Public Class Session

    Public Shared dh As New DataSetHandler()


    Public Shared screen As New FormHandler()


    Public Shared cfh As New CSVFileHandler()

    Public Shared ah As New ApplicationHandler()


    Public Shared alh As New AllocationHandler()

    Public Shared ph As New PrintHandler()

    Public Sub New()

    End Sub

End Class

End Namespace
