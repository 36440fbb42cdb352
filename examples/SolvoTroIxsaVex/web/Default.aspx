<%@ Page Language="C#" %>
<%@ Register TagPrefix="ixsavex" Namespace="SolvoTro.IxsaVex.Charting" Assembly="SolvoTroIxsaVex" %>
<html>
<head><title>VBChartWeb</title></head>
<body>
	<form runat="server">
		<ixsavex:VBChartWeb ID="Chart1" runat="server" Width="400" Height="300" ImageFormat="Png" ImageFileMode="WriteToDisk" />
	</form>
</body>
</html>
