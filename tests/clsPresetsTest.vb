''' <summary>
''' Tests that presets and the lock flag survive a write and read back through Preset.xml. All of
''' the tests share clsPresets' single in-memory setting and its one file path. They therefore
''' depend on the constructor removing any saved file first.
''' </summary>
Public Class clsPresetsTest
  ' Each test starts from no saved file.
  Public Sub New()
    System.IO.File.Delete(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Preset.xml"))
  End Sub

  <Fact>
  Public Sub SavedPresetsReadBackInOrder()
    ' With no saved file, this leaves an empty setting, and ClearPreset makes sure the list is
    ' empty.
    clsPresets.ReadSetting(False)
    clsPresets.ClearPreset()
    clsPresets.AddPreset("A", clsCard.CardNo.Cellar, clsCard.CardNo.Chapel, clsCard.CardNo.Moat, clsCard.CardNo.Village, clsCard.CardNo.Smithy, clsCard.CardNo.Spy, clsCard.CardNo.Thief, clsCard.CardNo.Mine, clsCard.CardNo.Witch, clsCard.CardNo.YoungWitch, clsCard.CardNo.Market, True, False)
    ' BlackMarket is the tenth card argument, and it is checked at No(9) to show that the last
    ' argument reaches the last index.
    clsPresets.AddPreset("B", clsCard.CardNo.None, clsCard.CardNo.None, clsCard.CardNo.None, clsCard.CardNo.None, clsCard.CardNo.None, clsCard.CardNo.None, clsCard.CardNo.None, clsCard.CardNo.None, clsCard.CardNo.None, clsCard.CardNo.BlackMarket, clsCard.CardNo.None, False, True)
    clsPresets.WriteSetting()

    ' Reading back replaces the in-memory data with the file's contents, so the asserts below
    ' check the deserialized values.
    clsPresets.ReadSetting(False)
    Assert.Equal(2, clsPresets.GetPresetCount)
    Assert.Equal("A", clsPresets.GetPresetName(0))
    Assert.Equal("B", clsPresets.GetPresetName(1))
    With clsPresets.GetPreset(0)
      ' Comparing the whole array checks that the order is kept, and Market, the eleventh card
      ' argument, must appear as Bane rather than in No.
      Assert.Equal(New clsCard.CardNo() {clsCard.CardNo.Cellar, clsCard.CardNo.Chapel, clsCard.CardNo.Moat, clsCard.CardNo.Village, clsCard.CardNo.Smithy, clsCard.CardNo.Spy, clsCard.CardNo.Thief, clsCard.CardNo.Mine, clsCard.CardNo.Witch, clsCard.CardNo.YoungWitch}, .No)
      Assert.Equal(clsCard.CardNo.Market, .Bane)
      Assert.True(.IsColony)
      Assert.False(.IsShelter)
    End With
    With clsPresets.GetPreset(1)
      Assert.Equal(clsCard.CardNo.BlackMarket, .No(9))
      Assert.False(.IsColony)
      Assert.True(.IsShelter)
    End With
  End Sub

  <Fact>
  Public Sub LockIsSetWhileOpenAndClearedOnClose()
    ' As frmMain.New does.
    clsPresets.ReadSetting(False)
    clsPresets.IsLock = True
    clsPresets.WriteSetting()
    ' Reading back proves that the flag reached the file, not just memory.
    clsPresets.ReadSetting(False)
    Assert.True(clsPresets.IsLock)

    ' As frmMain_Closing does.
    clsPresets.ReadSetting(False)
    clsPresets.IsLock = False
    clsPresets.WriteSetting()
    clsPresets.ReadSetting(False)
    Assert.False(clsPresets.IsLock)
  End Sub

  <Fact>
  Public Sub NoSavedFileGivesNoPresetsAndNoLock()
    ' The lock and the preset are changed only in memory and never written, so ReadSetting with no
    ' file present discards both.
    clsPresets.IsLock = True
    clsPresets.AddPreset("A", clsCard.CardNo.None, clsCard.CardNo.None, clsCard.CardNo.None, clsCard.CardNo.None, clsCard.CardNo.None, clsCard.CardNo.None, clsCard.CardNo.None, clsCard.CardNo.None, clsCard.CardNo.None, clsCard.CardNo.None, clsCard.CardNo.None, False, False)
    clsPresets.ReadSetting(False)
    Assert.Equal(0, clsPresets.GetPresetCount)
    Assert.False(clsPresets.IsLock)
  End Sub
End Class
