<%@ Page Language="C#" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head><title><%= Resources.ManagerResources.ErrorHeader %></title></head>
<body>
    <p class="error-msg"><%= Resources.ManagerResources.NoConnectionToService %></p>
</body>
</html>
