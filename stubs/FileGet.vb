' Stand-in for one member of Visual Basic's run-time library, FileGet of a byte array, which
' Mono's run-time library gets wrong: it fails when the array reaches past the end of the file.
' As on the .NET Framework, this reads what the file holds from RecordNumber on and leaves the
' rest of the array as it was. The reading itself is handed on to the run-time library.
Friend Module VisualBasicFileGet
    Friend Sub FileGet(FileNumber As Integer, ByRef Value As Byte(), RecordNumber As Long)
        Dim available As Long = Math.Min(Value.Length, LOF(FileNumber) - RecordNumber + 1)
        If available <= 0 Then Return
        Dim data As Array = New Byte(CInt(available) - 1) {}
        Microsoft.VisualBasic.FileSystem.FileGet(FileNumber, data, RecordNumber)
        Array.Copy(data, Value, available)
    End Sub
End Module
