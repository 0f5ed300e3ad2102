' Declares the inputs of a SolidWorks action. The inputs are the variable name that holds the
' application (default "SOLIDWORKS"), a required Name that takes no variable substitution, and a
' Show flag. The attributes place all three in the input category, in the order given by
' PropertyOrder.
Imports QuateTor.Interfaces
Imports System.ComponentModel

<Action("{57EEE5FC-973E-46A6-91AD-4A79CE9F0FE1}", Name := "ChangeLayerVisibleState", Title := "ChangeLayerVisibleState_Title", Description := "ChangeLayerVisibleState_Description", Category := "Global_Category_SolidWorks", Position := 24, UseTimeout := true)>
Partial Public Class ChangeLayerVisibleState
	Implements IAction
	
	<CategoryOrder("Global_Category_Input", 1)> _
	<DisplayName("Global_SolidWorks_DisplayName"), Description("PropertyActions_SolidWorks_Description"), DefaultValue("SOLIDWORKS"), PropertyOrder(1), Variable, Required> _
	Public Property SolidWorks As String = "SOLIDWORKS"
	
	''' <summary>
	''' Variable(false) marks Name as a literal value rather than a variable reference, while
	''' Required still forces it to be filled in.
	''' </summary>
	<CategoryOrder("Global_Category_Input", 1)> _
	<DisplayName("ChangeLayerVisibleState_Name_DisplayName"), Description("ChangeLayerVisibleState_Name_Description"), PropertyOrder(2), Variable(false), Required> _
	Public Property Name As String
	
	''' <summary>
	''' Show has no initializer or DefaultValue attribute, so it starts as False.
	''' </summary>
	<CategoryOrder("Global_Category_Input", 1)> _
	<DisplayName("ChangeLayerVisibleState_Show_DisplayName"), Description("ChangeLayerVisibleState_Show_Description"), PropertyOrder(3)> _
	Public Property Show As Boolean
End Class
