<%@ WebService Language="VB" CodeBehind="CodeBehindExample.asmx.vb" Class="ServiceLibrary.MathService" %>
