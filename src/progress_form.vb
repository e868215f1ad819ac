''' <summary>
''' Progress window that the write, read, initialize, select-read and retry loops drive through
''' ProgressBar1 and Label1.
''' </summary>
Public Class progress_form

End Class
