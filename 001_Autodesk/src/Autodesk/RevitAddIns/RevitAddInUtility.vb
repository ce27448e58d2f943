' Declares the enumerations for the add-in namespace: product, release, architecture and language
' identifiers, two flag sets for visibility and discipline, and internal signing and
' manifest-error kinds.
Imports Microsoft.Win32

Namespace Autodesk.RevitAddIns
Public Enum ProductType
  Architecture
  [Structure]
  MEP
  Revit
  Unknown
End Enum

Public Enum RevitVersion
  ''' <summary>
  ''' Unknown is -1 and Revit2011 is 1, so each later release counts up by one to Revit2019 = 9, and
  ''' 0 names no member.
  ''' </summary>
  Unknown = -1
  Revit2011 = 1
  Revit2012
  Revit2013
  Revit2014
  Revit2015
  Revit2016
  Revit2017
  Revit2018
  Revit2019
End Enum

Public Enum AddInArchitecture
  OS32bit = 1
  OS64bit
End Enum

Public Enum LanguageType
  Unknown = -1
  English_USA = 0
  German = 1
  Spanish = 2
  French = 3
  Italian = 4
  Dutch = 5
  Chinese_Simplified = 6
  Chinese_Traditional = 7
  Japanese = 8
  Korean = 9
  Russian = 10
  Czech = 11
  Polish = 12
  Hungarian = 13
  Brazilian_Portuguese = 14
  English_GB = 15
End Enum

Friend Enum CodeSigningStatus
  Signed
  Unsigned
  Corrupt
End Enum

''' <summary>
''' Values are distinct bits, so NotVisibleInProject Or NotVisibleInFamily gives 3, and
''' AlwaysVisible means no bit is set.
''' </summary>
<Flags>
Public Enum VisibilityMode
  AlwaysVisible = 0
  NotVisibleInProject = 1
  NotVisibleInFamily = 2
  NotVisibleWhenNoActiveDocument = 4
End Enum

<Flags>
Public Enum Discipline
  ''' <summary>
  ''' Any is 0 and sets no bit; Architecture Or MEP gives 5.
  ''' </summary>
  Any = 0
  Architecture = 1
  [Structure] = 2
  MEP = 4
End Enum

Friend Enum ManifestErrorKind
  Manifest
  AddInElement
  CommandElement
End Enum

End Namespace
