' Lets the user edit a list of stored card presets. Each preset is a ListBoxItem whose Tag holds
' its data object. Selecting an item binds pnlPreset to a clsPresetBind wrapper, which writes
' edits straight into that data object. Add, delete and move only rearrange the list box, and Save
' rebuilds the stored presets from the list in its current order. Import and export use a 13-field
' slash-separated text, and a lock flag in the settings is set while the window is open and
' cleared on closing.
Imports System.ComponentModel
Imports System.Windows.Controls

Public Class frmMain
  ''' <summary>
  ''' Binding wrapper for one list item: its getters read the preset data, and its setters parse
  ''' enum names and write them back into the same data object held in the item's Tag.
  ''' </summary>
  Private Class clsPresetBind
    Implements INotifyPropertyChanged
    Private _item As ListBoxItem
    Private _preset As clsPresets.clsPreset.clsPresetData
    Public Sub New(ByVal item As ListBoxItem)
      _item = item
      ' If Tag holds some other type, TryCast leaves _preset as Nothing, and every property access
      ' then throws.
      _preset = TryCast(item.Tag, clsPresets.clsPreset.clsPresetData)
    End Sub
    Public Property Name() As String
      Get
        Return _preset.Name
      End Get
      Set(ByVal value As String)
        _preset.Name = value
        ' The ListBoxItem caption is not bound, so it is set here to keep the list text in step
        ' with a rename.
        _item.Content = value
      End Set
    End Property
    Public Property No1() As String
      Get
        Return _preset.No(0).ToString
      End Get
      Set(ByVal value As String)
        ' Enum.Parse matches the case-sensitive member name or a numeric string, and throws for an
        ' unknown name.
        _preset.No(0) = CType([Enum].Parse(GetType(clsCard.CardNo), value), clsCard.CardNo)
        ' IsBane is computed from the No array, so each card setter raises its change to make
        ' bound controls re-read it.
        OnPropertyChanged("IsBane")
      End Set
    End Property
    Public Property No2() As String
      Get
        Return _preset.No(1).ToString
      End Get
      Set(ByVal value As String)
        _preset.No(1) = CType([Enum].Parse(GetType(clsCard.CardNo), value), clsCard.CardNo)
        OnPropertyChanged("IsBane")
      End Set
    End Property
    Public Property No3() As String
      Get
        Return _preset.No(2).ToString
      End Get
      Set(ByVal value As String)
        _preset.No(2) = CType([Enum].Parse(GetType(clsCard.CardNo), value), clsCard.CardNo)
        OnPropertyChanged("IsBane")
      End Set
    End Property
    Public Property No4() As String
      Get
        Return _preset.No(3).ToString
      End Get
      Set(ByVal value As String)
        _preset.No(3) = CType([Enum].Parse(GetType(clsCard.CardNo), value), clsCard.CardNo)
        OnPropertyChanged("IsBane")
      End Set
    End Property
    Public Property No5() As String
      Get
        Return _preset.No(4).ToString
      End Get
      Set(ByVal value As String)
        _preset.No(4) = CType([Enum].Parse(GetType(clsCard.CardNo), value), clsCard.CardNo)
        OnPropertyChanged("IsBane")
      End Set
    End Property
    Public Property No6() As String
      Get
        Return _preset.No(5).ToString
      End Get
      Set(ByVal value As String)
        _preset.No(5) = CType([Enum].Parse(GetType(clsCard.CardNo), value), clsCard.CardNo)
        OnPropertyChanged("IsBane")
      End Set
    End Property
    Public Property No7() As String
      Get
        Return _preset.No(6).ToString
      End Get
      Set(ByVal value As String)
        _preset.No(6) = CType([Enum].Parse(GetType(clsCard.CardNo), value), clsCard.CardNo)
        OnPropertyChanged("IsBane")
      End Set
    End Property
    Public Property No8() As String
      Get
        Return _preset.No(7).ToString
      End Get
      Set(ByVal value As String)
        _preset.No(7) = CType([Enum].Parse(GetType(clsCard.CardNo), value), clsCard.CardNo)
        OnPropertyChanged("IsBane")
      End Set
    End Property
    Public Property No9() As String
      Get
        Return _preset.No(8).ToString
      End Get
      Set(ByVal value As String)
        _preset.No(8) = CType([Enum].Parse(GetType(clsCard.CardNo), value), clsCard.CardNo)
        OnPropertyChanged("IsBane")
      End Set
    End Property
    Public Property No10() As String
      Get
        Return _preset.No(9).ToString
      End Get
      Set(ByVal value As String)
        _preset.No(9) = CType([Enum].Parse(GetType(clsCard.CardNo), value), clsCard.CardNo)
        OnPropertyChanged("IsBane")
      End Set
    End Property
    Public Property Bane() As String
      Get
        Return _preset.Bane.ToString
      End Get
      Set(ByVal value As String)
        _preset.Bane = CType([Enum].Parse(GetType(clsCard.CardNo), value), clsCard.CardNo)
        OnPropertyChanged("IsBane")
      End Set
    End Property
    Public Property IsColony() As Boolean
      Get
        Return _preset.IsColony
      End Get
      Set(ByVal value As Boolean)
        _preset.IsColony = value
      End Set
    End Property
    Public Property IsShelter() As Boolean
      Get
        Return _preset.IsShelter
      End Get
      Set(ByVal value As Boolean)
        _preset.IsShelter = value
      End Set
    End Property
    Public ReadOnly Property IsBane() As Boolean
      Get
        ' True when any slot of the No array holds BlackMarket or YoungWitch. For example, No(3) =
        ' YoungWitch gives True whatever Bane holds.
        Return Array.Exists(Of clsCard.CardNo)(_preset.No, Function(n As clsCard.CardNo) n = clsCard.CardNo.BlackMarket OrElse n = clsCard.CardNo.YoungWitch)
      End Get
    End Property
    ''' <summary>
    ''' Only "IsBane" is ever raised, so other bound fields update only when a fresh wrapper is
    ''' assigned.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Sub OnPropertyChanged(ByVal propertyName As String)
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

  End Class

  ''' <summary>
  ''' One entry of the card combo sources. NoString gives the same enum name text that the No1–No10
  ''' and Bane getters return, so the two can be matched.
  ''' </summary>
  Private Class clsBind

    Public No As clsCard.CardNo
    Public ReadOnly Property Name() As String
      Get
        Return clsCard.Name(No)
      End Get
    End Property
    Public ReadOnly Property NoString() As String
      Get
        Return No.ToString
      End Get
    End Property
  End Class

  ''' <summary>
  ''' The lock flag set in the constructor is cleared and written back after the settings are
  ''' re-read.
  ''' </summary>
  Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing

    clsPresets.ReadSetting(False)
    clsPresets.IsLock = False
    clsPresets.WriteSetting()
  End Sub
  Private _list As New List(Of clsBind)
  Public Sub New()

    ' この呼び出しは、Windows フォーム デザイナで必要です。
    InitializeComponent()

    ' InitializeComponent() 呼び出しの後で初期化を追加します。
    clsPresets.ReadSetting(False)
    ' Marks the settings as locked for as long as this window is open, and frmMain_Closing reverts
    ' it.
    clsPresets.IsLock = True
    clsPresets.WriteSetting()

    ' Builds the card choices from every CardNo except Colony, Platinum and Potion (the empty Case
    ' skips them) and cards whose set is System or Common.
    For Each v As clsCard.CardNo In [Enum].GetValues(GetType(clsCard.CardNo))
      Select Case v
      Case clsCard.CardNo.Colony, clsCard.CardNo.Platinum, clsCard.CardNo.Potion
      Case Else
        If clsCard.Sets(v) <> clsCard.CardSets.System AndAlso clsCard.Sets(v) <> clsCard.CardSets.Common Then
          _list.Add(New clsBind() With {.No = v})
        End If
      End Select
    Next

    ' All eleven combo boxes share this one list instance.
    cbo1.ItemsSource = _list
    cbo2.ItemsSource = _list
    cbo3.ItemsSource = _list
    cbo4.ItemsSource = _list
    cbo5.ItemsSource = _list
    cbo6.ItemsSource = _list
    cbo7.ItemsSource = _list
    cbo8.ItemsSource = _list
    cbo9.ItemsSource = _list
    cbo10.ItemsSource = _list
    cboBane.ItemsSource = _list

    SetList()
  End Sub

  Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnAdd.Click
    With lstPreset
      ' The new preset exists only in the list box until Save copies it into clsPresets.
      Dim data As New clsPresets.clsPreset.clsPresetData
      With data
        .Name = "新しいサプライ"
      End With
      Dim item As New ListBoxItem() With {.Content = data.Name, .Tag = data}
      .Items.Add(item)
      ' Selecting the new item raises SelectionChanged, which binds the editing panel to it.
      .SelectedIndex = .Items.Count - 1
      .ScrollIntoView(item)
    End With
  End Sub

  Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnDelete.Click
    With lstPreset
      Dim i As Integer = .SelectedIndex
      Dim item As ListBoxItem = TryCast(.SelectedItem, ListBoxItem)
      If item Is Nothing Then
        Exit Sub
      End If
      item.Tag = Nothing
      .Items.Remove(item)
      ' Keeps the selection on the same position, or on the new last item. For example, deleting
      ' index 2 of 3 leaves Count 2, so i becomes 1. An empty list gives -1, which means no
      ' selection.
      If i >= .Items.Count Then
        i = .Items.Count - 1
      End If
      .SelectedIndex = i
    End With
  End Sub

  Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnUp.Click
    With lstPreset
      Dim i As Integer = .SelectedIndex
      If i <= 0 Then
        Exit Sub
      End If
      ' Moves the neighbour above down instead of moving the selected item. With i = 3, the item
      ' at 2 is removed and reinserted at 3, so the selected item ends at 2.
      Dim item As ListBoxItem = TryCast(.Items(i - 1), ListBoxItem)
      If item Is Nothing Then
        Exit Sub
      End If
      .Items.Remove(item)
      .Items.Insert(i, item)
      i -= 1
      If i >= .Items.Count Then
        i = .Items.Count - 1
      End If
      .SelectedIndex = i
      .ScrollIntoView(.SelectedItem)
    End With
  End Sub

  Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnDown.Click
    With lstPreset
      Dim i As Integer = .SelectedIndex
      ' Exits when nothing is selected or the last item is selected. With i = 1, the item at 2 is
      ' removed and reinserted at 1, so the selected item ends at 2.
      If i < 0 OrElse i >= .Items.Count - 1 Then
        Exit Sub
      End If
      Dim item As ListBoxItem = TryCast(.Items(i + 1), ListBoxItem)
      If item Is Nothing Then
        Exit Sub
      End If
      .Items.Remove(item)
      .Items.Insert(i, item)
      i += 1
      If i >= .Items.Count Then
        i = .Items.Count - 1
      End If
      .SelectedIndex = i
      .ScrollIntoView(.SelectedItem)
    End With
  End Sub

  Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSave.Click
    ' The store is emptied and refilled in list order, so moves and deletions take effect only
    ' here. Items whose Tag holds no preset are skipped.
    clsPresets.ClearPreset()
    For Each item As ListBoxItem In lstPreset.Items
      Dim data As clsPresets.clsPreset.clsPresetData = TryCast(item.Tag, clsPresets.clsPreset.clsPresetData)
      If data Is Nothing Then
        Continue For
      End If
      With data
        clsPresets.AddPreset(.Name, .No(0), .No(1), .No(2), .No(3), .No(4), .No(5), .No(6), .No(7), .No(8), .No(9), .Bane, .IsColony, .IsShelter)
      End With
    Next
    clsPresets.WriteSetting()
    MsgBox("保存しました", MsgBoxStyle.Information)
  End Sub

  Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnImport.Click
    Dim item As ListBoxItem = TryCast(lstPreset.SelectedItem, ListBoxItem)
    If item Is Nothing Then
      MsgBox("プリセット設定を選択してください", MsgBoxStyle.Exclamation)
      Exit Sub
    End If
    Dim data As clsPresets.clsPreset.clsPresetData = TryCast(item.Tag, clsPresets.clsPreset.clsPresetData)
    If data Is Nothing Then
      Exit Sub
    End If
    ' The expected format is ten card names, then bane, colony flag and shelter flag, as
    ' btnExport_Click writes it.
    Dim s() As String = Split(txtImport.Text, "/")
    If s.Count <> 13 Then
      MsgBox("書式が違います", MsgBoxStyle.Exclamation)
      Exit Sub
    End If
    ' All eleven card names are checked before anything is written, so a bad entry leaves the
    ' preset unchanged. IsDefined with a string matches exact member names only.
    For i As Integer = 0 To 10
      If [Enum].IsDefined(GetType(clsCard.CardNo), s(i)) = False Then
        MsgBox("定義されていないカード名です" + vbCrLf + s(i), MsgBoxStyle.Exclamation)
        Exit Sub
      End If
    Next
    Dim isColony As Boolean = False
    Try
      ' CBool accepts "True"/"False" in any case and numeric strings (non-zero is True), and
      ' throws for other text.
      isColony = CBool(s(11))
    Catch ex As Exception
      MsgBox("定義されていない値です" + vbCrLf + s(11), MsgBoxStyle.Exclamation)
      Exit Sub
    End Try
    Dim isShelter As Boolean = False
    Try
      isShelter = CBool(s(12))
    Catch ex As Exception
      MsgBox("定義されていない値です" + vbCrLf + s(12), MsgBoxStyle.Exclamation)
      Exit Sub
    End Try

    ' Assignment starts only after every field has passed validation.
    For i As Integer = 0 To 9
      data.No(i) = CType([Enum].Parse(GetType(clsCard.CardNo), s(i)), clsCard.CardNo)
    Next
    data.Bane = CType([Enum].Parse(GetType(clsCard.CardNo), s(10)), clsCard.CardNo)
    data.IsColony = isColony
    data.IsShelter = isShelter

    ' A fresh wrapper makes the panel re-read every field, because the imported values raised no
    ' change events.
    pnlPreset.DataContext = Nothing
    pnlPreset.DataContext = New clsPresetBind(item)
    txtImport.Text = String.Empty
  End Sub

  Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnExport.Click
    Dim item As ListBoxItem = TryCast(lstPreset.SelectedItem, ListBoxItem)
    If item Is Nothing Then
      Exit Sub
    End If
    Dim data As clsPresets.clsPreset.clsPresetData = TryCast(item.Tag, clsPresets.clsPreset.clsPresetData)
    If data Is Nothing Then
      Exit Sub
    End If
    ' Declares indices 0 to 12, which gives 13 fields. Boolean ToString yields "True"/"False",
    ' which CBool accepts on import.
    Dim s(12) As String
    For i As Integer = 0 To 9
      s(i) = data.No(i).ToString
    Next
    s(10) = data.Bane.ToString
    s(11) = data.IsColony.ToString
    s(12) = data.IsShelter.ToString
    txtImport.Text = Join(s, "/")
    ' Focusing runs txtImport_GotFocus, which selects the exported text for copying.
    txtImport.Focus()
  End Sub

  Private Sub lstPreset_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles lstPreset.SelectionChanged
    Dim item As ListBoxItem = TryCast(lstPreset.SelectedItem, ListBoxItem)
    If item Is Nothing Then
      Exit Sub
    End If

    ' Exits earlier on no selection, so after the list empties the panel keeps its last
    ' DataContext.
    pnlPreset.DataContext = Nothing
    pnlPreset.DataContext = New clsPresetBind(item)

  End Sub

  Private Sub SetList()
    With lstPreset.Items
      .Clear()
      ' Content takes the stored name and Tag takes the preset object, and the wrapper and Save
      ' both read from these.
      For i As Integer = 0 To clsPresets.GetPresetCount - 1
        .Add(New ListBoxItem() With {.Content = clsPresets.GetPresetName(i), .Tag = clsPresets.GetPreset(i)})
      Next
    End With
  End Sub

  Private Sub txtImport_GotFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtImport.GotFocus
    ' Selecting everything on focus lets pasted import text replace the old content.
    txtImport.SelectAll()
  End Sub
End Class
