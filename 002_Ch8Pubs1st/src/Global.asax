<%@ Application Codebehind="Global.asax.cs" Inherits="Ch8Pubs_1st.Global" %>
