' Lists the kinds of warning an add-in entry can carry.
Namespace Autodesk.RevitAddIns
Public Enum WarningType
  ''' <summary>
  ''' As the first member, NoWarning is 0, the default value.
  ''' </summary>
  NoWarning
  ClassNotFound
  WrongAssemblyPath
  UncaughtException
  GUIDConflict
  NoFullClassName
  NoClientId
  NoAssembly
  NoApplicationName
  InvalidFormatClientId
  WrongAvailabilityClass
  UncaughtExceptionInAvailabilityClass
  InvalidTransactionAttributeError
  InvalidRegenerationAttributeError
  NoVendorId
End Enum
End Namespace
