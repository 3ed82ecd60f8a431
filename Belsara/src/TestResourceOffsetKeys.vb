''' <summary>
''' Resource offsets per control kind, each chained from the one before. As a result, Toolbar is
''' 220, Spread 300, Message 400 and Other 460, and inserting a member shifts every later offset.
''' </summary>
Public Enum TestResourceOffsetKeys
    Base = 0
    CommandButton = 20
    CheckBox = CommandButton + 20
    OptionButton = CheckBox + 20
    ListBox = OptionButton + 20
    ComboBox = ListBox + 20
    Frame = ComboBox + 20
    ListView = Frame + 20
    Label = ListView + 20
    Statusbar = Label + 20
    Tab = Statusbar + 20
    Toolbar = Tab + 20
    Spread = Toolbar + 80
    Message = Spread + 100
    Other = Message + 60
End Enum
