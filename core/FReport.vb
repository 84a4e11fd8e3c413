''' <summary>Source under which the errors of the reports of invoice management are logged.</summary>
Public NotInheritable Class FReport
End Class
