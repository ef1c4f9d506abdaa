''' <summary>
''' Lists three outcomes a save can report: success, cancellation or I/O error.
''' </summary>
Friend Enum SaveScreenResult
    OK
    Cancelled
    IOError
End Enum
