Namespace PriceSurfer.Enumerations
''' -----------------------------------------------------------------------------
''' Project	 : PriceSurferDB
''' Class	 : enumSourceType
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' This is the enumerator for installer source doc type containing types such as  APT or APX
''' </summary>
''' <remarks>
''' 
''' </remarks>
''' -----------------------------------------------------------------------------
Public Enum enumSourceType
    ''' <summary>
    ''' The values are explicit. Any integer stored or compared elsewhere depends on APT staying 0
    ''' and APX staying 1.
    ''' </summary>
    APT = 0     'Advanced Pricelist 2003 compiled [object (APINT.DLL) Model]
    APX = 1     'Advanced Pricelist Express movex -> .apt (Pricelist XML Model)
End Enum

''' <summary>
''' This is the enumerator for export type excel, text
''' </summary>
''' <remarks>
''' </remarks>
Public Enum enumExportFormat
    ''' <summary>
    ''' Excel is 0 and Text is 1. Keep these numbers fixed so stored choices map back unchanged.
    ''' </summary>
    Excel = 0   'Save the export as excel format
    Text = 1    'Save the export as text format
End Enum
End Namespace
