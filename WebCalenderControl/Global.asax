<%@ Application Language="vb" Inherits="WebCalenderControl.Global" %>
