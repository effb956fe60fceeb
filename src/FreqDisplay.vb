' A plain data holder that pairs a Single frequency with three name strings and an untyped tag
' object.
Option Explicit On
Option Strict On

Public Class FreqDisplay
  Public Property FullNameStacked As String
  Public Property FullName As String
  Public Property ShortName As String
  Public Property Frequency As Single
  Public Property Tag As Object


End Class
