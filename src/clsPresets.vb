''' <summary>
''' Holds one shared setting, a lock flag and an ordered list of named card presets, and loads it
''' from or saves it to Preset.xml with XmlSerializer. ReadSetting replaces the whole in-memory
''' setting, so changes not yet written are lost, and WriteSetting overwrites the file with the
''' current setting. Callers build the list with ClearPreset and AddPreset, save it, and later read
''' presets back by index.
''' </summary>
Public Class clsPresets
  ' What is saved: the lock and the list of presets.
  Public Class clsPreset
    Public Class clsPresetData
      Public Name As String
      ''' <summary>
      ''' No(9) declares ten slots, indices 0 to 9, and AddPreset always replaces it with a new
      ''' ten-element array.
      ''' </summary>
      Public No(9) As clsCard.CardNo
      Public Bane As clsCard.CardNo
      Public IsColony As Boolean
      Public IsShelter As Boolean
    End Class
    Public IsLock As Boolean
    Public Presets As New List(Of clsPresetData)
  End Class

  ' The presets are saved in one XML file beside the program.
  Private Shared ReadOnly _path As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Preset.xml")
  ''' <summary>
  ''' Every shared member reads and changes this single object, and ReadSetting swaps it for a new
  ''' one.
  ''' </summary>
  Private Shared _setting As New clsPreset

  Public Shared Property IsLock() As Boolean
    Get
      Return _setting.IsLock
    End Get
    Set(ByVal value As Boolean)
      _setting.IsLock = value
    End Set
  End Property

  ' isDefault starts from the default setting, no presets and no lock, without reading the file.
  Public Shared Sub ReadSetting(ByVal isDefault As Boolean)
    ' Resetting first means that when isDefault is set or the file is missing, the result is an
    ' empty setting rather than the previous one.
    _setting = New clsPreset
    If isDefault OrElse Not System.IO.File.Exists(_path) Then
      Exit Sub
    End If
    Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(clsPreset))
    ' The file is known to exist at this point, but errors in opening or deserializing it
    ' propagate to the caller.
    Using stream As New System.IO.FileStream(_path, System.IO.FileMode.Open)
      _setting = CType(serializer.Deserialize(stream), clsPreset)
    End Using
  End Sub

  Public Shared Sub WriteSetting()
    Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(clsPreset))
    ' FileMode.Create truncates an existing file, so the file holds only the current setting.
    Using stream As New System.IO.FileStream(_path, System.IO.FileMode.Create)
      serializer.Serialize(stream, _setting)
    End Using
  End Sub

  Public Shared Sub ClearPreset()
    _setting.Presets.Clear()
  End Sub

  Public Shared Sub AddPreset(ByVal name As String, ByVal no1 As clsCard.CardNo, ByVal no2 As clsCard.CardNo, ByVal no3 As clsCard.CardNo, ByVal no4 As clsCard.CardNo, ByVal no5 As clsCard.CardNo, ByVal no6 As clsCard.CardNo, ByVal no7 As clsCard.CardNo, ByVal no8 As clsCard.CardNo, ByVal no9 As clsCard.CardNo, ByVal no10 As clsCard.CardNo, ByVal bane As clsCard.CardNo, ByVal isColony As Boolean, ByVal isShelter As Boolean)
    Dim data As New clsPreset.clsPresetData
    With data
      .Name = name
      ' The arguments no1 to no10 keep their order as indices 0 to 9.
      .No = New clsCard.CardNo() {no1, no2, no3, no4, no5, no6, no7, no8, no9, no10}
      .Bane = bane
      .IsColony = isColony
      .IsShelter = isShelter
    End With
    ' Presets are appended, and duplicate names are allowed, so a preset's index is its position
    ' in the order it was added.
    _setting.Presets.Add(data)
  End Sub

  Public Shared Function GetPresetCount() As Integer
    Return _setting.Presets.Count
  End Function

  ''' <summary>
  ''' The index must lie between 0 and GetPresetCount minus 1, or the list throws
  ''' ArgumentOutOfRangeException.
  ''' </summary>
  Public Shared Function GetPresetName(ByVal i As Integer) As String
    Return _setting.Presets(i).Name
  End Function

  Public Shared Function GetPreset(ByVal i As Integer) As clsPreset.clsPresetData
    ' Returns the stored object itself, so changing its fields changes the setting that
    ' WriteSetting saves.
    Return _setting.Presets(i)
  End Function
End Class
