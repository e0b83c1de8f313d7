<%@ Application Codebehind="global.asax.vb" Inherits="Ch8_Two_Tables_Read_Only.Global" %>
