Imports Xunit.Abstractions
Imports Xunit.Sdk

''' <summary>Runs a class's tests in the order of their names, for tests that share one running program.</summary>
Public Class ByName
    Implements ITestCaseOrderer
    Public Function OrderTestCases(Of TTestCase As ITestCase)(ByVal testCases As IEnumerable(Of TTestCase)) As IEnumerable(Of TTestCase) Implements ITestCaseOrderer.OrderTestCases
        Return testCases.OrderBy(Function(t) t.TestMethod.Method.Name)
    End Function
End Class

''' <summary>The jobs of the main form, in the order a user meets them, on one running program.</summary>
<TestCaseOrderer("IdentificationTag.ByName", "IdentificationTag.Tests")>
Public Class FormJobs
    Implements IClassFixture(Of RunningProgram)
    Private ReadOnly m_objProgram As RunningProgram
    Private ReadOnly m_objForm As frmMain

    Public Sub New(ByVal objProgram As RunningProgram)
        m_objProgram = objProgram
        m_objForm = objProgram.Form
    End Sub

    <Fact>
    Public Sub Job01_StartShowsWaitingAndThePrinter()
        Assert.NotNull(m_objForm)
        Assert.Equal("待機中...", m_objProgram.OnUi(Function() m_objForm.lblMsg.Text))
        Assert.Equal("新　盛", m_objProgram.OnUi(Function() m_objForm.lblSelectedPrinter.Text))
    End Sub
End Class
