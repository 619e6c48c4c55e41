<%@ Page Inherits="ASP.report_fir_aspx" %>
