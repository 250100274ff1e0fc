Imports System.Configuration

''' <summary>
''' 001's My.Settings (a Friend class), reached by name. Mono's settings provider reads only the entry
''' assembly's .config, and the test AppDomain has no entry assembly: the tests apply the values of
''' their own App.config (SoapService.Tests.dll.config) through the settings' indexer.
''' </summary>
Module ClientSettings
    Function Settings() As ApplicationSettingsBase
        Return CType(Type.GetType("zalmeno.web.happySoapService.My.MySettings, zalmenowebhappySoapService").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
    End Function

    Sub ApplyTestConfig()
        Dim config = XDocument.Load(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile)
        For Each setting In config.Root.<applicationSettings>.Elements("zalmeno.web.happySoapService.My.MySettings").<setting>
            Settings()(setting.@name) = Convert.ChangeType(setting.<value>.Value, Settings().Properties(setting.@name).PropertyType)
        Next
    End Sub
End Module
