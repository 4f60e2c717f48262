' Ribbon button handlers, each opening one named form through Evvivia.OO_00oOO.Forms and passing
' Integer.MaxValue for both Open arguments; none of them reads its event arguments. The handlers
' share no state and need no call order, so each stands alone and can be wired up or removed on
' its own.
Option Compare Text
Imports Evvivia
Imports 易豪家居建材联盟数据系统.Public


''' <summary>
''' Because this is a Module, its subs are shared, so no instance has to be created before a handler
''' runs.
''' </summary>
Public Module UserCode
    Sub AFJs3UdXrnlw5A3DG(ByVal e As Evvivia.RibbonButtonEventArgs)
        ' The form is picked by this name string, so if a form is renamed, the string here must be
        ' changed to match.
        Evvivia.OO_00oOO.Forms("售卡明细").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub
    Sub Aukqj70v3nQ3oCuKf(ByVal e As Evvivia.RibbonButtonEventArgs)
        Evvivia.OO_00oOO.Forms("数据明细").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub
    Sub ANZWARlfvfqnfYuNc(ByVal e As Evvivia.RibbonButtonEventArgs)
        Evvivia.OO_00oOO.Forms("联动次数统计").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub
    Sub AZxyWF4lHLhwpism9(ByVal e As Evvivia.RibbonButtonEventArgs)
        Evvivia.OO_00oOO.Forms("明细统计").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub
    Sub AGRyUemQ9EcEwutGX(ByVal e As Evvivia.RibbonButtonEventArgs)
        Evvivia.OO_00oOO.Forms("卡成单").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub
    Sub Ay6fh7WYDEWMVrUz5(ByVal e As Evvivia.RibbonButtonEventArgs)
        Evvivia.OO_00oOO.Forms("联盟活动记录").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub
    Sub A7RG4CICwuD73fqSw(ByVal e As Evvivia.RibbonButtonEventArgs)
        Evvivia.OO_00oOO.Forms("成单奖励").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub
    Sub AnyMbjYq7XUICrGbM(ByVal e As Evvivia.RibbonButtonEventArgs)
        Evvivia.OO_00oOO.Forms("联动成单统计").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub
    Sub ASH4NFV3ExTuXlnnq(ByVal e As Evvivia.RibbonButtonEventArgs)
        Evvivia.OO_00oOO.Forms("对赌统计").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub
    Sub Af5njarBt2SNL5Q3D(ByVal e As Evvivia.RibbonButtonEventArgs)
        Evvivia.OO_00oOO.Forms("贡献汇总").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub
    Sub A9n0uFTE0werrip1b(ByVal e As Evvivia.RibbonButtonEventArgs)
        Evvivia.OO_00oOO.Forms("关于").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub
    ''' <summary>
    ''' This handler follows the same pattern as those above, so adding a button means adding
    ''' another sub of this shape with its form's name.
    ''' </summary>
    Sub AYqM7BxbmgfZBr3X5(ByVal e As Evvivia.RibbonButtonEventArgs)
        Evvivia.OO_00oOO.Forms("联动贡献").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub
End Module
