Namespace My

   ''' <summary>
   ''' The application framework: Form1 is the main form, the program ends when it closes and
   ''' My.Settings is saved on the way out.
   ''' </summary>
   Partial Friend Class MyApplication

      Public Sub New()
         Me.SaveMySettingsOnExit = True
         Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
      End Sub

      Protected Overrides Sub OnCreateMainForm()
         Me.MainForm = Global.FenviNo.Form1
      End Sub
   End Class

End Namespace
