Imports NUnit.Framework

''' <summary>
''' Tests XmlUtil against fixed XML strings held in constants. Each test passes one of them in and
''' compares the returned string with a literal, so the input constants must stay in step with the
''' expected strings.
''' </summary>
<TestFixture()> Public Class XmlUtilTest

    ''' <summary>
    ''' "patient" occurs once, so index 0 selects it.
    ''' </summary>
    Const input As String = "<report><patient><mrn>01</mrn><lastName>Doe</lastName><firstName>Jane</firstName></patient></report>"

    <Test()> Public Sub getXmlElementAsXml()
        Dim expectedXml As String
        Dim actualXml As String

        ' InnerXml gives the child markup without the enclosing patient tags.
        expectedXml = "<mrn>01</mrn><lastName>Doe</lastName><firstName>Jane</firstName>"
        ' Same element and index as getXmlElementAsText, so the two tests differ only in the mode
        ' constant. The result therefore shows how GET_AS_XML and GET_AS_TEXT treat the same node.
        actualXml = XmlUtil.getXmlElement(input, "patient", 0, XmlUtil.GET_AS_XML)

        ' AreEqual on strings is an exact character comparison. Any added whitespace, XML
        ' declaration or changed tag form in the result fails the test, and "01" must keep its
        ' leading zero.
        NUnit.Framework.Assert.AreEqual(expectedXml, actualXml)

    End Sub

    <Test()> Public Sub getXmlElementAsText()
        Dim expectedXml As String
        Dim actualXml As String

        ' InnerText joins child text with no separators: "01" + "Doe" + "Jane".
        expectedXml = "01DoeJane"
        ' The element is found by name and index here too. Only the last argument changes what is
        ' returned.
        actualXml = XmlUtil.getXmlElement(input, "patient", 0, XmlUtil.GET_AS_TEXT)

        NUnit.Framework.Assert.AreEqual(expectedXml, actualXml)

    End Sub

    ''' <summary>
    ''' Holds two reports with reportid 1 and 2; only report 2 should change.
    ''' </summary>
    Const setReportElementXmlInput As String = "<root><report><transaccount>aamt</transaccount><reportid>1</reportid><filename>aamt-1.doc</filename><patient><mrn>01</mrn><lastName>Doe</lastName><firstName>Jane</firstName></patient><dictating><firstName>Dick</firstName><lastName>Wad</lastName></dictating><worktype><name>Slow</name></worktype></report><report><transaccount>aamt</transaccount><reportid>2</reportid><filename>aamt-2.doc</filename><patient><mrn>301</mrn><lastName>Brown</lastName><firstName>Bobby</firstName></patient><dictating><firstName>P</firstName><lastName>Diddy</lastName></dictating><worktype><name>Gansta</name></worktype></report></root>"

    ''' <summary>
    ''' The input has no status element in either report. The test checks both that the element is
    ''' created and that it lands in the right report.
    ''' </summary>
    <Test()> Public Sub setReportElement_elementDoesNotExist()
        Dim expectedXml As String
        Dim actualXml As String

        ' The new status element is appended as the last child of report 2, and report 1 is
        ' unchanged.
        expectedXml = "<root><report><transaccount>aamt</transaccount><reportid>1</reportid><filename>aamt-1.doc</filename><patient><mrn>01</mrn><lastName>Doe</lastName><firstName>Jane</firstName></patient><dictating><firstName>Dick</firstName><lastName>Wad</lastName></dictating><worktype><name>Slow</name></worktype></report><report><transaccount>aamt</transaccount><reportid>2</reportid><filename>aamt-2.doc</filename><patient><mrn>301</mrn><lastName>Brown</lastName><firstName>Bobby</firstName></patient><dictating><firstName>P</firstName><lastName>Diddy</lastName></dictating><worktype><name>Gansta</name></worktype><status>failure</status></report></root>"
        ' The report id is passed as the string "2". Both reports have identical child names, so
        ' only the reportid value separates the report that must change from the one that must
        ' not.
        actualXml = XmlUtil.setReportElement(setReportElementXmlInput, "2", "status", "failure")

        ' The expected string is the input with "<status>failure</status>" inserted just before
        ' report 2's closing tag. Any other difference, such as reformatting, fails the
        ' comparison.
        NUnit.Framework.Assert.AreEqual(expectedXml, actualXml)
    End Sub

    ''' <summary>
    ''' Same as the first input except that report 2 already has status "test".
    ''' </summary>
    Const setReportElementXmlInput2 As String = "<root><report><transaccount>aamt</transaccount><reportid>1</reportid><filename>aamt-1.doc</filename><patient><mrn>01</mrn><lastName>Doe</lastName><firstName>Jane</firstName></patient><dictating><firstName>Dick</firstName><lastName>Wad</lastName></dictating><worktype><name>Slow</name></worktype></report><report><transaccount>aamt</transaccount><reportid>2</reportid><filename>aamt-2.doc</filename><patient><mrn>301</mrn><lastName>Brown</lastName><firstName>Bobby</firstName></patient><dictating><firstName>P</firstName><lastName>Diddy</lastName></dictating><worktype><name>Gansta</name></worktype><status>test</status></report></root>"

    ''' <summary>
    ''' This pairs with setReportElement_elementDoesNotExist: the same call is made, but on input
    ''' where the element is already present.
    ''' </summary>
    <Test()> Public Sub setReportElement_elementExists()
        Dim expectedXml As String
        Dim actualXml As String

        ' The existing status text is replaced in place and no second status element is added.
        expectedXml = "<root><report><transaccount>aamt</transaccount><reportid>1</reportid><filename>aamt-1.doc</filename><patient><mrn>01</mrn><lastName>Doe</lastName><firstName>Jane</firstName></patient><dictating><firstName>Dick</firstName><lastName>Wad</lastName></dictating><worktype><name>Slow</name></worktype></report><report><transaccount>aamt</transaccount><reportid>2</reportid><filename>aamt-2.doc</filename><patient><mrn>301</mrn><lastName>Brown</lastName><firstName>Bobby</firstName></patient><dictating><firstName>P</firstName><lastName>Diddy</lastName></dictating><worktype><name>Gansta</name></worktype><status>failure</status></report></root>"
        ' The arguments are identical to the call in setReportElement_elementDoesNotExist. Only
        ' the input differs, so both tests expect the same output string.
        actualXml = XmlUtil.setReportElement(setReportElementXmlInput2, "2", "status", "failure")

        ' The expected string differs from setReportElementXmlInput2 only in the status text,
        ' "test" becoming "failure".
        NUnit.Framework.Assert.AreEqual(expectedXml, actualXml)
    End Sub

End Class
