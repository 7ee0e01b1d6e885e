Namespace My

   ''' <summary>
   ''' The user-scoped settings that Form1 restores at start and writes back when it closes.
   ''' </summary>
   Partial Friend NotInheritable Class MySettings
      Inherits Global.System.Configuration.ApplicationSettingsBase

      Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)
      Private Shared addedHandler As Boolean

      ' The application framework saves the settings when the program shuts down.
      Private Shared Sub AutoSaveSettings(ByVal sender As Object, ByVal e As System.EventArgs)
         If My.Application.SaveMySettingsOnExit Then My.Settings.Save()
      End Sub

      Public Shared ReadOnly Property [Default]() As MySettings
         Get
            If Not addedHandler Then
               AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
               addedHandler = True
            End If
            Return defaultInstance
         End Get
      End Property

      <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("127.0.0.1")> _
      Public Property IPaddress() As String
         Get
            Return CType(Me("IPaddress"), String)
         End Get
         Set(ByVal value As String)
            Me("IPaddress") = value
         End Set
      End Property

      <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("7775")> _
      Public Property IPport() As String
         Get
            Return CType(Me("IPport"), String)
         End Get
         Set(ByVal value As String)
            Me("IPport") = value
         End Set
      End Property

      <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("0, 0")> _
      Public Property MainPos() As Global.System.Drawing.Point
         Get
            Return CType(Me("MainPos"), Global.System.Drawing.Point)
         End Get
         Set(ByVal value As Global.System.Drawing.Point)
            Me("MainPos") = value
         End Set
      End Property
   End Class

   <Global.Microsoft.VisualBasic.HideModuleName()> _
   Friend Module MySettingsProperty
      Friend ReadOnly Property Settings() As Global.FenviNo.My.MySettings
         Get
            Return Global.FenviNo.My.MySettings.Default
         End Get
      End Property
   End Module

End Namespace
