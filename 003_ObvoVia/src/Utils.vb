' Groups shared helpers. One turns cached rule data into a ruledata XML string with an inline
' XSLT, one is a lazily created timing object whose results can be appended to a file, and one
' measures a width for option lists.
Imports System.Xml
Imports System.IO
Imports System.Xml.XPath
Public Class Utils
    Protected Friend Shared Function TransformXML(ByVal rulesSearchString As String) As String

        ' Each node matched by rulesSearchString becomes one rule. The string is placed inside a
        ' single-quoted select attribute, so it must be an XPath expression without single quotes.
        ' Up to three action elements are written, each only when its actiontype field is not
        ' empty, and origxpath and tablesinfo are likewise written only when non-empty.
        Dim xslt As String = "<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'><xsl:output method='xml' version='1.0' encoding='UTF-8' indent='yes' /><xsl:template match='NewDataSet'><ruledata><xsl:for-each select='" & rulesSearchString & "'><rule><rulename><xsl:value-of select='Rulename/.' /></rulename><xpath><xsl:value-of select='xpath' /></xpath><priority><xsl:value-of select='priority' /></priority><xsl:if test='actiontype1[.!=""""]'><action><xsl:attribute name='type'><xsl:value-of select='actiontype1' /></xsl:attribute><xsl:attribute name='secret'><xsl:value-of select='actionsecret1'/></xsl:attribute><xsl:value-of select='actionargs1' /></action></xsl:if><xsl:if test='actiontype2[.!=""""]'><action><xsl:attribute name='type'><xsl:value-of select='actiontype2' /></xsl:attribute><xsl:attribute name='secret'><xsl:value-of select='actionsecret2'/></xsl:attribute><xsl:value-of select='actionargs2' /></action></xsl:if><xsl:if test='actiontype3[.!=""""]'><action><xsl:attribute name='type'><xsl:value-of select='actiontype3' /></xsl:attribute><xsl:attribute name='secret'><xsl:value-of select='actionsecret3'/></xsl:attribute><xsl:value-of select='actionargs3' /></action></xsl:if><persistent><xsl:value-of select='Persistent' /></persistent><Triggers><xsl:value-of select='Triggers' /></Triggers><xsl:if test='origxpath[.!=""""]'><origxpath><xsl:value-of select='origxpath'/></origxpath></xsl:if><xsl:if test='tablesinfo[.!=""""]'><tablesinfo><xsl:for-each select='tablesinfo/tabledata'><tabledata><xsl:attribute name='name'><xsl:value-of select='@name'/></xsl:attribute><xsl:value-of select='.'/></tabledata></xsl:for-each></tablesinfo></xsl:if></rule></xsl:for-each></ruledata></xsl:template></xsl:stylesheet>"
        Dim trans As New Xml.Xsl.XslTransform
        Dim reader As XmlReader = New XmlTextReader(xslt, XmlNodeType.Document, Nothing)
        trans.Load(reader, Nothing, Nothing)


        Dim result As New StringWriter()
        ' The source is RulesManagement.CachedRules. The stylesheet's only template matches
        ' NewDataSet elements, so ruledata is produced only from those.
        trans.Transform(RulesManagement.CachedRules, Nothing, result, Nothing)

        reader = Nothing
        Return result.ToString
    End Function

    Private Shared intTimer As TIMERLib.TimerObj
    Public Shared Property NavTimer() As TIMERLib.TimerObj
        Get
            ' The object is created on first use, and that instance is shared by later timing
            ' calls until it is replaced through the setter.
            If intTimer Is Nothing Then
                intTimer = New TIMERLib.TimerObjClass
            End If
            Return intTimer
        End Get
        Set(value As TIMERLib.TimerObj)
            intTimer = value
        End Set
    End Property

    Public Shared Sub SaveTimerResults()
        Dim strResult As String = NavTimer.GetResults()
        ' Appends to a file beside config.xml (c:\pelvirio by default), so it grows with every call.
        System.IO.File.AppendAllText(IO.Path.Combine(IO.Path.GetDirectoryName(DatabaseHandler.dbFunctions.ConfigLocation), "pnrwatchertimings.xml"), strResult)
    End Sub

    ''' <summary>
    ''' Measures a string of T characters as long as the longest optionText, using a new TextBox's
    ''' default font. For example, a longest option of 12 characters measures TTTTTTTTTTTT. An empty
    ''' list makes Max throw.
    ''' </summary>
    Public Shared Function GetMaxControlWidth(str As List(Of Actions.PNRWatcherTableOptions)) As Short

        Dim txtTemp As New TextBox
        Dim maxChars As Short = Aggregate x In str Into Max(x.optionText.Length)
        Dim widestText As New String("T", maxChars)
        Return TextRenderer.MeasureText(widestText, txtTemp.Font).Width

    End Function

End Class
