<%@ Page Language="C#" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head>
    <title>Request stopped</title>
</head>
<body>
    <h1>The request was stopped</h1>
    <p>The address asked for is not allowed.</p>
</body>
</html>
