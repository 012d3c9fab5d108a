' Defines the shapes that Newtonsoft.Json maps to and from the commands JSON, with JsonProperty
' giving each key name. The root holds a version and a command list, and each command holds its
' features and usage steps.
Imports Newtonsoft.Json

''' <summary>
''' POCO classes for the commands JSON structure
''' </summary>
Public Class CommandsData
    <JsonProperty("version")>
    Public Property Version As String = "1.0"

    ''' <summary>
    ''' Collections start empty, so a newly created item, or one read from JSON without that key,
    ''' has no null list.
    ''' </summary>
    <JsonProperty("commands")>
    Public Property Commands As New List(Of CommandItem)()
End Class

Public Class CommandItem
    <JsonProperty("id")>
    Public Property Id As String = ""

    <JsonProperty("name")>
    Public Property Name As String = ""

    <JsonProperty("module")>
    Public Property [Module] As String = ""

    <JsonProperty("category")>
    Public Property Category As String = ""

    <JsonProperty("shortDescription")>
    Public Property ShortDescription As String = ""

    <JsonProperty("isFavorite")>
    Public Property IsFavorite As Boolean = False

    <JsonProperty("features")>
    Public Property Features As New List(Of String)()

    <JsonProperty("usage")>
    Public Property Usage As New CommandUsage()
End Class

Public Class CommandUsage
    <JsonProperty("steps")>
    Public Property Steps As New List(Of CommandStep)()
End Class

Public Class CommandStep
    ''' <summary>
    ''' This value is stored under the key step, not stepNumber.
    ''' </summary>
    <JsonProperty("step")>
    Public Property StepNumber As Integer

    <JsonProperty("instruction")>
    Public Property Instruction As String = ""

    <JsonProperty("image")>
    Public Property Image As String = Nothing
End Class
