' Stand-in for the Chilkat library's Global (a commercial library no registry serves here). As
' with the library, any unlock code begins a 30-day trial counted from the first unlock on this
' machine; the date is kept in a file in the user's profile. After 30 days no code unlocks.
Public Class [Global]
    Public Property LastErrorText As String = ""

    Public Function UnlockBundle(ByVal unlockCode As String) As Boolean
        Dim file = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".chilkat_trial")
        Dim first As DateTime
        Try
            If System.IO.File.Exists(file) Then
                first = DateTime.Parse(System.IO.File.ReadAllText(file).Trim(), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.RoundtripKind)
            Else
                first = DateTime.UtcNow
                System.IO.File.WriteAllText(file, first.ToString("o"))
            End If
        Catch ex As Exception
            LastErrorText = "The trial record could not be read: " & ex.Message
            Return False
        End Try
        If DateTime.UtcNow > first.AddDays(30) Then
            LastErrorText = "The 30-day trial period has ended. A purchased unlock code is required."
            Return False
        End If
        LastErrorText = ""
        Return True
    End Function
End Class
