<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.reg" %>
<html>
<head><meta charset="utf-8"><title><%= myConst("sitename") %> - 会员注册</title></head>
<body>
<% toolbar() %>
<div class="tdbg-dark"><img src="<%= style("PicBullet") %>"> 会员注册</div>
<form runat="server">
<asp:Label id="Laberror" runat="server" ForeColor="Red" /><br>
用户名: <asp:TextBox id="Txtname" runat="server" /> <asp:RequiredFieldValidator id="RequiredFieldValidator1" runat="server" ControlToValidate="Txtname" ErrorMessage="请填写用户名" /><br>
密码: <asp:TextBox id="Txtpwd" runat="server" TextMode="Password" /> <asp:RequiredFieldValidator id="RequiredFieldValidator2" runat="server" ControlToValidate="Txtpwd" ErrorMessage="请填写密码" /><br>
确认密码: <asp:TextBox id="Txtpwd2" runat="server" TextMode="Password" /> <asp:RequiredFieldValidator id="RequiredFieldValidator3" runat="server" ControlToValidate="Txtpwd2" ErrorMessage="请确认密码" /> <asp:CompareValidator id="CompareValidator1" runat="server" ControlToValidate="Txtpwd2" ControlToCompare="Txtpwd" ErrorMessage="两次密码不同" /><br>
Email: <asp:TextBox id="Txtemail" runat="server" /> <asp:RequiredFieldValidator id="RequiredFieldValidator4" runat="server" ControlToValidate="Txtemail" ErrorMessage="请填写Email" /> <asp:RegularExpressionValidator id="RegularExpressionValidator1" runat="server" ControlToValidate="Txtemail" ValidationExpression="\S+@\S+\.\S+" ErrorMessage="Email格式不对" /><br>
密码提示问题: <asp:TextBox id="Txtask" runat="server" /> <asp:RequiredFieldValidator id="RequiredFieldValidator5" runat="server" ControlToValidate="Txtask" ErrorMessage="请填写问题" /><br>
答案: <asp:TextBox id="Txthd" runat="server" /> <asp:RequiredFieldValidator id="RequiredFieldValidator6" runat="server" ControlToValidate="Txthd" ErrorMessage="请填写答案" /><br>
QQ: <asp:TextBox id="Txtqq" runat="server" /> <asp:RegularExpressionValidator id="Regularexpressionvalidator2" runat="server" ControlToValidate="Txtqq" ValidationExpression="\d+" ErrorMessage="QQ为数字" />
ICQ: <asp:TextBox id="Txticq" runat="server" /> MSN: <asp:TextBox id="Txtmsn" runat="server" /><br>
性别: <asp:RadioButton id="Radm" runat="server" GroupName="sex" Text="男" Checked="True" /> <asp:RadioButton id="Radw" runat="server" GroupName="sex" Text="女" /><br>
生日: <asp:TextBox id="Textyear" runat="server" Columns="4" />年 <asp:RegularExpressionValidator id="RegularExpressionValidator3" runat="server" ControlToValidate="Textyear" ValidationExpression="\d{4}" ErrorMessage="年份为四位数字" />
<asp:DropDownList id="Dromon" runat="server">
<asp:ListItem>1</asp:ListItem>
<asp:ListItem>2</asp:ListItem>
<asp:ListItem>3</asp:ListItem>
<asp:ListItem>4</asp:ListItem>
<asp:ListItem>5</asp:ListItem>
<asp:ListItem>6</asp:ListItem>
<asp:ListItem>7</asp:ListItem>
<asp:ListItem>8</asp:ListItem>
<asp:ListItem>9</asp:ListItem>
<asp:ListItem>10</asp:ListItem>
<asp:ListItem>11</asp:ListItem>
<asp:ListItem>12</asp:ListItem>
</asp:DropDownList>月 <asp:DropDownList id="Droday" runat="server">
<asp:ListItem>1</asp:ListItem>
<asp:ListItem>2</asp:ListItem>
<asp:ListItem>3</asp:ListItem>
<asp:ListItem>4</asp:ListItem>
<asp:ListItem>5</asp:ListItem>
<asp:ListItem>6</asp:ListItem>
<asp:ListItem>7</asp:ListItem>
<asp:ListItem>8</asp:ListItem>
<asp:ListItem>9</asp:ListItem>
<asp:ListItem>10</asp:ListItem>
<asp:ListItem>11</asp:ListItem>
<asp:ListItem>12</asp:ListItem>
<asp:ListItem>13</asp:ListItem>
<asp:ListItem>14</asp:ListItem>
<asp:ListItem>15</asp:ListItem>
<asp:ListItem>16</asp:ListItem>
<asp:ListItem>17</asp:ListItem>
<asp:ListItem>18</asp:ListItem>
<asp:ListItem>19</asp:ListItem>
<asp:ListItem>20</asp:ListItem>
<asp:ListItem>21</asp:ListItem>
<asp:ListItem>22</asp:ListItem>
<asp:ListItem>23</asp:ListItem>
<asp:ListItem>24</asp:ListItem>
<asp:ListItem>25</asp:ListItem>
<asp:ListItem>26</asp:ListItem>
<asp:ListItem>27</asp:ListItem>
<asp:ListItem>28</asp:ListItem>
<asp:ListItem>29</asp:ListItem>
<asp:ListItem>30</asp:ListItem>
<asp:ListItem>31</asp:ListItem>
</asp:DropDownList>日<br>
血型: <asp:DropDownList id="Droblood" runat="server"><asp:ListItem>A</asp:ListItem><asp:ListItem>B</asp:ListItem><asp:ListItem>AB</asp:ListItem><asp:ListItem>O</asp:ListItem></asp:DropDownList><br>
真实姓名: <asp:TextBox id="Textname" runat="server" /> 国家: <asp:TextBox id="Textcountry" runat="server" /> 省份: <asp:TextBox id="Textsen" runat="server" /> 城市: <asp:TextBox id="Textshi" runat="server" /><br>
电话: <asp:TextBox id="Texttel" runat="server" /> <asp:RegularExpressionValidator id="RegularExpressionValidator4" runat="server" ControlToValidate="Texttel" ValidationExpression="[\d-]+" ErrorMessage="电话为数字" /><br>
地址: <asp:TextBox id="Textadd" runat="server" /> 邮编: <asp:TextBox id="Textyb" runat="server" /> <asp:RegularExpressionValidator id="RegularExpressionValidator5" runat="server" ControlToValidate="Textyb" ValidationExpression="\d{6}" ErrorMessage="邮编为六位数字" /><br>
学历: <asp:DropDownList id="Droxl" runat="server"><asp:ListItem>小学</asp:ListItem><asp:ListItem>初中</asp:ListItem><asp:ListItem>高中</asp:ListItem><asp:ListItem>大专</asp:ListItem><asp:ListItem>本科</asp:ListItem><asp:ListItem>硕士</asp:ListItem><asp:ListItem>博士</asp:ListItem></asp:DropDownList>
职业: <asp:TextBox id="Textzy" runat="server" /> 院校: <asp:TextBox id="Textyx" runat="server" /><br>
<asp:Button id="Btnreg" runat="server" Text="注册" />
</form>
