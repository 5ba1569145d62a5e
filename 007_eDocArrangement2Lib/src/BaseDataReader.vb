' Adds reading, closing and disposal to the field accessors; Shadows hides any inherited Dispose
' and binds this one to IDisposable.
Option Strict On
Option Explicit On

Imports System
'******************************************************************************
' ClassName       : BaseDataReader
' Extends Class   : BaseDataField
' Implements      : IDisposable
' Name            : データリーダークラス
'******************************************************************************
Public MustInherit Class BaseDataReader
  Inherits BaseDataField
  Implements IDisposable

  Public MustOverride Function Read() As Boolean
  Public MustOverride Sub Close()
  Public MustOverride Shadows Sub Dispose() Implements IDisposable.Dispose

End Class
