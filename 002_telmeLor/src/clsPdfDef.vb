' Only stores shared state in Friend fields, with no constructor or methods; every list and the
' byte array start as Nothing until other code assigns them.
Imports Deflate.Deflater
Imports Deflate.InfTree
Imports System.Runtime.CompilerServices
Imports System.IO

Public Class clsPDFDef
  Friend Tabxref As Tabxref
        Friend DataBuffer As ArrayList
        Friend CrossRef As ArrayList
        Friend Reader As System.IO.FileStream
        Friend EOF As Integer
        Friend Cmap As ArrayList
        Friend StrOut As ArrayList
        Friend PageCounter As Integer
        Friend ReaderBytes() As Byte
        Friend XrefPosition As Integer
        Friend LastPostion As Integer
        Friend ObjStart As Integer
        Friend ObEnd As Integer

    End Class
