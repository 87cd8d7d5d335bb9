''' <summary>
''' Declares a public class that has no members or behavior.
''' </summary>
Public Class SmtpEmailSetup

End Class
