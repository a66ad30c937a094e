<?xml version="1.0" encoding="utf-8"?>
<language>
  <base>
    <news_search>搜索：</news_search>
    <search_title>标题</search_title>
    <news_search_content>内容</news_search_content>
    <news_search_author>作者</news_search_author>
    <news_search_class>所有栏目</news_search_class>
  </base>
  <admin>
    <login_wrong_code>验证码错误！</login_wrong_code>
    <login_fail>用户名或密码错误！</login_fail>
  </admin>
</language>
