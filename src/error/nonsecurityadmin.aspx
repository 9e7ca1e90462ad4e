<%@ Page Language="vb" %>
<!DOCTYPE html>
<html>
<head><title>Access denied</title></head>
<body><p>This page needs a security administrator with the reporting role.</p></body>
</html>
