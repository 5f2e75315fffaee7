''' <summary>
''' Maps each card in the game to a Japanese display name and to the card set it belongs to, using
''' two shared functions that hold no state. Name and Sets are separate Select Case lookups over the
''' same CardNo enum, so a new card needs a case in both. Any value neither lookup lists gets an
''' empty name and the System set, which is how None is treated.
''' </summary>
Public Class clsCard
  ''' <summary>
  ''' System is not a real set: it is what Sets returns for None and for any CardNo it does not
  ''' list.
  ''' </summary>
  Public Enum CardSets
    System
    Common
    Basic
    Alchemy
    Prosperity
    Cornucopia
    Promo
  End Enum

  ' None is the value a new preset holds in its ten cards and bane; its name is never shown.
  Public Enum CardNo
    None
    Copper
    Silver
    Gold
    Estate
    Duchy
    Province
    Curse
    Potion
    Platinum
    Colony
    Cellar
    Chapel
    Moat
    Chancellor
    Village
    Woodcutter
    Workshop
    Bureaucrat
    Feast
    Gardens
    Militia
    Moneylender
    Remodel
    Smithy
    Spy
    Thief
    ThroneRoom
    CouncilRoom
    Festival
    Laboratory
    Library
    Market
    Mine
    Witch
    Adventurer
    YoungWitch
    BlackMarket
  End Enum

  ''' <summary>
  ''' Looks up the display name by matching the card's enum value, so it works only for members
  ''' listed below. Any other value, including an integer cast to CardNo outside the enum, gets an
  ''' empty string.
  ''' </summary>
  Public Shared Function Name(ByVal no As CardNo) As String
    Select Case no
    Case CardNo.Copper
      Return "銅貨"
    Case CardNo.Silver
      Return "銀貨"
    Case CardNo.Gold
      Return "金貨"
    Case CardNo.Estate
      Return "屋敷"
    Case CardNo.Duchy
      Return "公領"
    Case CardNo.Province
      Return "属州"
    Case CardNo.Curse
      Return "呪い"
    Case CardNo.Potion
      Return "ポーション"
    Case CardNo.Platinum
      Return "白金貨"
    Case CardNo.Colony
      Return "植民地"
    Case CardNo.Cellar
      Return "地下貯蔵庫"
    Case CardNo.Chapel
      Return "礼拝堂"
    Case CardNo.Moat
      Return "堀"
    Case CardNo.Chancellor
      Return "宰相"
    Case CardNo.Village
      Return "村"
    Case CardNo.Woodcutter
      Return "木こり"
    Case CardNo.Workshop
      Return "工房"
    Case CardNo.Bureaucrat
      Return "役人"
    Case CardNo.Feast
      Return "祝宴"
    Case CardNo.Gardens
      Return "庭園"
    Case CardNo.Militia
      Return "民兵"
    Case CardNo.Moneylender
      Return "金貸し"
    Case CardNo.Remodel
      Return "改築"
    Case CardNo.Smithy
      Return "鍛冶屋"
    Case CardNo.Spy
      Return "密偵"
    Case CardNo.Thief
      Return "泥棒"
    Case CardNo.ThroneRoom
      Return "玉座の間"
    Case CardNo.CouncilRoom
      Return "議事堂"
    Case CardNo.Festival
      Return "祝祭"
    Case CardNo.Laboratory
      Return "研究所"
    Case CardNo.Library
      Return "書庫"
    Case CardNo.Market
      Return "市場"
    Case CardNo.Mine
      Return "鉱山"
    Case CardNo.Witch
      Return "魔女"
    Case CardNo.Adventurer
      Return "冒険者"
    Case CardNo.YoungWitch
      Return "魔女娘"
    Case CardNo.BlackMarket
      Return "闇市場"
    ' None lands here, so its name is String.Empty.
    Case Else
      Return String.Empty
    End Select
  End Function

  ''' <summary>
  ''' Groups cards by the set they come from, not by the kind of card. Potion therefore goes to
  ''' Alchemy, and Platinum and Colony go to Prosperity, apart from the Common treasures, victory
  ''' cards and curse. For example, Sets(CardNo.Potion) returns Alchemy and Sets(CardNo.Gold)
  ''' returns Common.
  ''' </summary>
  Public Shared Function Sets(ByVal no As CardNo) As CardSets
    Select Case no
    Case CardNo.Copper, CardNo.Silver, CardNo.Gold, CardNo.Estate, CardNo.Duchy, CardNo.Province, CardNo.Curse
      Return CardSets.Common
    Case CardNo.Potion
      Return CardSets.Alchemy
    Case CardNo.Platinum, CardNo.Colony
      Return CardSets.Prosperity
    Case CardNo.Cellar, CardNo.Chapel, CardNo.Moat, CardNo.Chancellor, CardNo.Village, CardNo.Woodcutter, CardNo.Workshop, CardNo.Bureaucrat, CardNo.Feast, CardNo.Gardens, CardNo.Militia, CardNo.Moneylender, CardNo.Remodel, CardNo.Smithy, CardNo.Spy, CardNo.Thief, CardNo.ThroneRoom, CardNo.CouncilRoom, CardNo.Festival, CardNo.Laboratory, CardNo.Library, CardNo.Market, CardNo.Mine, CardNo.Witch, CardNo.Adventurer
      Return CardSets.Basic
    Case CardNo.YoungWitch
      Return CardSets.Cornucopia
    Case CardNo.BlackMarket
      Return CardSets.Promo
    ' None and any value not listed above fall to System, and the card test depends on None doing
    ' so.
    Case Else
      Return CardSets.System
    End Select
  End Function
End Class
