''' <summary>
''' Context menu for the macro list that adds one copy item, whose clicks go to the caller's
''' handler.
''' </summary>
Public Class AppMacroSelectorMenuClass
  Inherits BaseContextMenuClass

  Public Sub New(ByVal vForm As Form)
    MyBase.new(vForm)
  End Sub

  Public Sub AddCustomMenuOfMacroList(pClick As BaseContextMenuClass.dClick)
    With mContextMenuStrip
      AddMenu(pClick, .Items, "CopyMessage", "コピー(&C)", "CopyMessage")
    End With
  End Sub

End Class
