<%@ Page Language="VB" %>
<html><body>Home</body></html>
