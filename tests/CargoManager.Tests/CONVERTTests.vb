Imports System.IO

''' <summary>
''' Checks that the Conversions dialog writes its four settings to CargoSettings.Ini and, once the
''' in-memory values are cleared as at a fresh start, shows them again when it is reopened.
''' </summary>
Public Class CONVERTTests
    <Fact>
    Public Sub ConversionsAreWrittenToTheSettingsFileAndReadAgainAtTheNextStart()
        ResetData()
        RunJob(Sub(main) main.MnuConversions.PerformClick(),
               Dialog("Conversions", Sub(f)
                                         Dim d = CType(f, Conversions)
                                         ' Each combo's saved number is its index plus one, so
                                         ' index 3 is stored as VolumeListNbr=4 and index 1 as
                                         ' VolumeFieldNbr=2.
                                         d.CmbVolumeList.SelectedIndex = 3
                                         d.CmbVolumeField.SelectedIndex = 1
                                         d.TxtUnit.Text = "Litres"
                                         d.TxtCents.Text = "0.9,25,0.6"
                                         Click(f, "CmdOK")
                                     End Sub))
        Dim ini = File.ReadAllLines(Path.Combine(Folder, "CargoSettings.Ini"))
        Assert.Contains("VolumeListNbr=4", ini)
        Assert.Contains("VolumeFieldNbr=2", ini)
        Assert.Contains("UnitDefinition=Litres", ini)
        Assert.Contains("CentsLitreRates=0.9,25,0.6", ini)

        ' A new start has none of them in memory until it reads the settings file.
        VolumeListNbr = 0 : VolumeFieldNbr = 0 : UnitDefinition = "" : CentsLitreRates = ""
        ' The three cent limits are zeroed as well, so no value left from the first run can reach
        ' the second.
        CentsLessLimit = 0 : CentsLimit = 0 : CentsOverLimit = 0
        Dim shown = ""
        RunJob(Sub(main) main.MnuConversions.PerformClick(),
               Dialog("Conversions", Sub(f)
                                         Dim d = CType(f, Conversions)
                                         shown = String.Join("|", d.CmbVolumeList.Text, d.CmbVolumeField.Text, d.TxtUnit.Text, d.TxtCents.Text)
                                         Click(f, "CmdCancel")
                                     End Sub))
        Assert.Equal("Custom Field 1|Custom List 2|Litres|0.9,25,0.6", shown)
    End Sub
End Class
