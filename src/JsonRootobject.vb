''' <summary>
''' A user interface template: groups of points, as Newtonsoft reads and writes them.
''' </summary>
Public Class JsonRootobject
   ''' <summary>
   ''' The device type, a text and the firmware it fits, as in "X1247_Controller_103".
   ''' </summary>
   Public Property name As String
   Public Property Group As List(Of JsonGroup)
End Class

Public Class JsonGroup
   Public Property name As String
   Public Property Point As List(Of JsonPoint)
End Class

Public Class JsonPoint
   ''' <summary>
   ''' A name starting "#sh#" is a sub-header, shown as a node of its own.
   ''' </summary>
   Public Property name As String
   ''' <summary>
   ''' "ShowEnum", "SetEnum", "ShowValue" or "SetValue".
   ''' </summary>
   Public Property Type As String
   Public Property Address As JsonAddress
   Public Property Calculate As JsonCalculate
   <Newtonsoft.Json.JsonProperty("Enum")>
   Public Property _Enum As List(Of String)
   ''' <summary>
   ''' The value as 8 hex digits, most significant first.
   ''' </summary>
   Public Property presentValue As String
End Class

Public Class JsonAddress
   Public Property index As Integer
   ''' <summary>
   ''' "S16", "S32", else unsigned.
   ''' </summary>
   Public Property format As String
End Class

Public Class JsonCalculate
   ''' <summary>
   ''' "10" means the register holds tenths.
   ''' </summary>
   Public Property scaling As String
   Public Property min As String
   Public Property max As String
End Class
