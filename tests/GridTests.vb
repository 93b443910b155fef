Public Class GridTests
    Inherits AddinTest

    <Fact>
    Public Sub AssemblyOpensWithOneRowPerComponent()
        Doc("top.SLDASM", "[Properties]", "[Configuration Default]",
            "[Component plate-1]", "File=plate.SLDPRT", "Configuration=Default",
            "[Component bolt-1]", "File=bolt.SLDPRT", "Configuration=M8",
            "[Component bolt-2]", "File=bolt.SLDPRT", "Configuration=M8")
        Doc("plate.SLDPRT", "[Properties]", "部品番号=P-1", "[Configuration Default]")
        Doc("bolt.SLDPRT", "[Properties]", "部品番号=B-8", "[Configuration M8]")
        Ini("[CompAtt]", "CompAtt1=0,部品番号,部品番号,U,SW,,1")
        Open("top.SLDASM")
        Assert.Equal({"top.SLDASM|Default|", " plate.SLDPRT|Default|P-1", " bolt.SLDPRT|M8|B-8", " bolt.SLDPRT|M8|B-8"},
                     Rows(3, 5, Column("部品番号(U)")))
    End Sub
End Class
