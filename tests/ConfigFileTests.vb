Imports System.IO
Imports DALLAVIK
Imports Xunit

''' <summary>
''' Job 18: the suite's config files in DataPath\Config (ElrezoConfig, ElrezoConfigSetting).
''' Adding a key with IsAlwaysSave on saves twice in a row, and Mono's configuration runtime writes
''' an empty file on a save with nothing changed; so new keys are written here the batched way
''' (IsAlwaysSave off, then Save), as CKRBASELIBConfig does, and IsAlwaysSave is used on keys that
''' are there.
''' </summary>
Public Class ConfigFileTests

    <Fact>
    Public Sub ElrezoConfigCreatesWritesReadsBackAndRemoves()
        Using db As New TestDatabase
            Dim cfg As New ElrezoConfig("BackupSetting") With {.IsAlwaysSave = False}
            Assert.Equal(Path.Combine(db.Folder, "Config", "BackupSetting.config"), cfg.ConfigPath)
            Assert.True(File.Exists(cfg.ConfigPath))
            Assert.Equal(Path.Combine(db.Folder, "Config", "User.config"), New ElrezoConfig(ElrezoConfig.ENM_FILENAME.User, True).ConfigPath)

            Assert.True(cfg.SetValue("Keiri", "/data/backup"))
            Assert.True(cfg.SetValue(ElrezoConfig.ENM_CONFIG_KEY_SKM.KYUYO_CALC, "2", "1"))
            Assert.Null(New ElrezoConfig("BackupSetting").GetValue("Keiri"))
            Assert.True(cfg.Save())

            Dim reread As New ElrezoConfig("BackupSetting")
            Assert.Equal("/data/backup", reread.GetValue("Keiri"))
            Assert.Equal("1", reread.GetValue(ElrezoConfig.ENM_CONFIG_KEY_SKM.KYUYO_CALC, "2"))
            Assert.Null(reread.GetValue(ElrezoConfig.ENM_CONFIG_KEY_SKM.KYUYO_CALC))

            ' with IsAlwaysSave on, a change is written at once
            Assert.True(reread.SetValue("Keiri", "/data/backup2"))
            Assert.Equal("/data/backup2", New ElrezoConfig("BackupSetting").GetValue(Of String)("Keiri"))
            Assert.True(reread.Remove("Keiri"))
            Assert.Null(New ElrezoConfig("BackupSetting").GetValue("Keiri"))
            Assert.Equal("1", New ElrezoConfig("BackupSetting").GetValue("KYUYO_CALC2"))
        End Using
    End Sub

    <Fact>
    Public Sub ElrezoConfigSettingKeepsItsFileInTheConfigFolder()
        Using db As New TestDatabase
            Dim cs As New ElrezoConfigSetting("DALLAVIK.config") With {.IsAlwaysSave = False}
            Assert.Equal(Path.Combine(db.Folder, "Config", "DALLAVIK.config"), cs.ConfigPath)

            Assert.True(cs.SetValue(ElrezoConfigSetting.ENM_SETTING_NAME.ServerName, "SV01"))
            Assert.True(cs.SetValue("DIALOG_TOP", "10"))
            Assert.True(cs.Save())

            Dim reread As New ElrezoConfigSetting("DALLAVIK.config")
            Assert.Equal("SV01", reread.GetValue(ElrezoConfigSetting.ENM_SETTING_NAME.ServerName))
            Assert.Equal("10", reread.GetValue(Of String)("DIALOG_TOP"))
            Assert.Equal(10, reread.GetValue(Of Integer)("DIALOG_TOP"))
            Assert.True(reread.Remove("DIALOG_TOP"))
            Assert.Null(New ElrezoConfigSetting("DALLAVIK.config").GetValue("DIALOG_TOP"))
        End Using
    End Sub

    <Fact>
    Public Sub ElrezoConfigValueReadsAndWritesTheApplicationFile()
        Using db As New TestDatabase
            Dim cs As New ElrezoConfigSetting("ElrezoApp.config") With {.IsAlwaysSave = False}
            cs.SetValue("SystemName", "経理")
            cs.Save()

            Assert.Equal("経理", ElrezoConfig.ElrezoConfigValue("SystemName"))
            ElrezoConfig.ElrezoConfigValue("SystemName") = "CISA経理R"
            Assert.Equal("CISA経理R", ElrezoConfig.ElrezoConfigValue("SystemName"))
        End Using
    End Sub

End Class
