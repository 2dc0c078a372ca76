Namespace My

    'Questa classe consente di gestire eventi specifici della classe delle impostazioni:
    ' L'evento SettingChanging viene generato prima della modifica di un valore di impostazione.
    ' L'evento PropertyChanged viene generato dopo la modifica di un valore di impostazione.
    ' L'evento SettingsLoaded viene generato dopo il caricamento dei valori di impostazione.
    ' L'evento SettingsSaving viene generato prima del salvataggio dei valori di impostazione.
    Partial Friend NotInheritable Class MySettings

        ' Sotto Mono un'impostazione mai letta o rimasta al valore predefinito viene salvata vuota
        ' (al riavvio si legge "" o Color.Empty al posto del predefinito) e le modifiche fatte dentro
        ' una StringCollection predefinita (UltimiFile) vanno perse: riassegnando ogni valore prima
        ' del salvataggio viene scritto per intero.
        Private Sub MySettings_SettingsSaving(sender As Object, e As Global.System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each Valore As Global.System.Configuration.SettingsPropertyValue In Me.PropertyValues
                Valore.PropertyValue = Valore.PropertyValue
            Next
        End Sub

    End Class
End Namespace
