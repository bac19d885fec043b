''' <summary>
''' Lists the kinds of curve-fit result that can be requested, from goodness-of-fit measures to
''' per-parameter statistics, residuals and predicted values.
''' </summary>
Public Enum FoxCurveFitAnalysisType
    Adjusted_R_Squared
    Akaike_Information_Criterion
    Bayesian_Information_Criterion
    Coefficient_Of_Variation
    F_Statistic
    Log_likelihood
    P_Value
    Parameter_Value
    Parameter_p_Value
    Parameter_t_statistic
    Parameter_standard_error
    Predicted_Values
    R_Squared
    Standard_Error
    Residual_Error
    Residual_Sum_Of_Squares
End Enum
