''' <summary>
''' Shares one string, obtained from StringLookup when the module initializes.
''' </summary>
Friend Module Constants
  ''' <summary>
  ''' This is a writable field, so any code in the assembly can replace it.
  ''' </summary>
  Public LookupValue As String = StringLookup.GetString(1905182858)

End Module
