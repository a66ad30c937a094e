-- Zendanex schema and seed rows: SQLite DDL for the Jet (Access) tables that the site (002), the forum (004) and dlls (005) use; build db/global.asa with `sqlite3 db/global.asa < db/global.sql`.

-- Yes/No columns are BOOLEAN and hold -1 (True) or 0 (False), as Jet does. Dates are DATETIME text
-- 'YYYY-MM-DD HH:MM:SS'. Text and memo columns are NOT NULL DEFAULT '' because the code reads them into
-- String and compares them with "".

BEGIN TRANSACTION;

-- ---------------------------------------------------------------- site (002_Zendanex)

-- Category types offered by admin_classadd.
CREATE TABLE [type] (
    typeid  INTEGER PRIMARY KEY,
    [type]  TEXT NOT NULL DEFAULT ''
);

-- Categories. parentID 0 = top level (depth 0); children have depth 1.
-- typeid 1 = articles (ccurl list.aspx), 2 = downloads (ccurl downlist.aspx).
-- cInNav -1: top-level ones are home page sections and NavList entries (bl.appstart datalist),
--            children are listed under them in NavList.
-- cInBar -1: top-level ones are in the toolbar (bl.BarStr); cTempid 1 links ccurl?cid=, 0 links cUrl.
-- canAdd -1: top-level article ones are imgindex sections, and move targets in admin_move.
-- articleNum counts the rows (articles or downloads) whose classid is the category.
CREATE TABLE Aclass (
    classID     INTEGER PRIMARY KEY AUTOINCREMENT,
    [class]     TEXT NOT NULL DEFAULT '',
    parentID    INTEGER NOT NULL DEFAULT 0,
    depth       INTEGER NOT NULL DEFAULT 0,
    orderID     INTEGER NOT NULL DEFAULT 0,
    articleNum  INTEGER NOT NULL DEFAULT 0,
    typeid      INTEGER NOT NULL DEFAULT 1,
    cInNav      BOOLEAN NOT NULL DEFAULT 0,
    cInBar      BOOLEAN NOT NULL DEFAULT 0,
    canAdd      BOOLEAN NOT NULL DEFAULT 0,
    cTempid     INTEGER NOT NULL DEFAULT 0,
    cUrl        TEXT NOT NULL DEFAULT '',
    ccurl       TEXT NOT NULL DEFAULT '',
    pPath       TEXT NOT NULL DEFAULT '',
    cBindNum    INTEGER NOT NULL DEFAULT 0,
    logo        TEXT NOT NULL DEFAULT '',
    newsAd      TEXT NOT NULL DEFAULT '',
    headAd      TEXT NOT NULL DEFAULT ''
);

-- Articles. sireclass is the top-level category of classid (classid itself when it is top level).
CREATE TABLE article (
    articleid    INTEGER PRIMARY KEY AUTOINCREMENT,
    title        TEXT NOT NULL DEFAULT '',
    classid      INTEGER NOT NULL DEFAULT 0,
    sireclass    INTEGER NOT NULL DEFAULT 0,
    hits         INTEGER NOT NULL DEFAULT 0,
    summary      TEXT NOT NULL DEFAULT '',
    titleimg     TEXT NOT NULL DEFAULT '',
    imgNews      BOOLEAN NOT NULL DEFAULT 0,
    dateandtime  DATETIME NOT NULL DEFAULT (datetime('now','localtime')),
    content      TEXT NOT NULL DEFAULT '',
    aUrl         TEXT NOT NULL DEFAULT '',
    headline     BOOLEAN NOT NULL DEFAULT 0,
    topicid      BOOLEAN NOT NULL DEFAULT 0,
    highlight    BOOLEAN NOT NULL DEFAULT 0,
    Nkey         TEXT NOT NULL DEFAULT '',
    writer       TEXT NOT NULL DEFAULT '',
    writefrom    TEXT NOT NULL DEFAULT ''
);

-- Downloads. sN -1 = saddN is a file in the softml folder, 0 = saddN is a full URL.
CREATE TABLE download (
    sid         INTEGER PRIMARY KEY AUTOINCREMENT,
    sname       TEXT NOT NULL DEFAULT '',
    classid     INTEGER NOT NULL DEFAULT 0,
    ssireclass  INTEGER NOT NULL DEFAULT 0,
    sdate       DATETIME NOT NULL DEFAULT (datetime('now','localtime')),
    sbig        TEXT NOT NULL DEFAULT '',
    shit        INTEGER NOT NULL DEFAULT 0,
    sstar       TEXT NOT NULL DEFAULT '',
    stype       TEXT NOT NULL DEFAULT '',
    spt         TEXT NOT NULL DEFAULT '',
    syy         TEXT NOT NULL DEFAULT '',
    simg        TEXT NOT NULL DEFAULT '',
    sfrom       TEXT NOT NULL DEFAULT '',
    scom        TEXT NOT NULL DEFAULT '',
    smember     BOOLEAN NOT NULL DEFAULT 0,
    sinfo       TEXT NOT NULL DEFAULT '',
    sadd1       TEXT NOT NULL DEFAULT '',
    sadd2       TEXT NOT NULL DEFAULT '',
    sadd3       TEXT NOT NULL DEFAULT '',
    sadd4       TEXT NOT NULL DEFAULT '',
    sadd5       TEXT NOT NULL DEFAULT '',
    s1          BOOLEAN NOT NULL DEFAULT 0,
    s2          BOOLEAN NOT NULL DEFAULT 0,
    s3          BOOLEAN NOT NULL DEFAULT 0,
    s4          BOOLEAN NOT NULL DEFAULT 0,
    s5          BOOLEAN NOT NULL DEFAULT 0,
    memberid    INTEGER NOT NULL DEFAULT 0,
    skey        TEXT NOT NULL DEFAULT '',
    addinfo1    TEXT NOT NULL DEFAULT '',
    addinfo2    TEXT NOT NULL DEFAULT '',
    addinfo3    TEXT NOT NULL DEFAULT '',
    addinfo4    TEXT NOT NULL DEFAULT '',
    addinfo5    TEXT NOT NULL DEFAULT ''
);

-- Guestbook. GuestType ('1' member, '0' guest) and GuestSex ('1' male, '0' female) are text,
-- because dlAll_ItemCreated writes strings such as "[会员]" and "(酷哥)" back into the row.
-- GuestDatetime is the post date (no code names it; for the markup).
CREATE TABLE guest (
    GuestId             INTEGER PRIMARY KEY AUTOINCREMENT,
    GuestName           TEXT NOT NULL DEFAULT '',
    GuestType           TEXT NOT NULL DEFAULT '0',
    GuestSex            TEXT NOT NULL DEFAULT '1',
    GuestOicq           TEXT NOT NULL DEFAULT '',
    GuestMsn            TEXT NOT NULL DEFAULT '',
    GuestIcq            TEXT NOT NULL DEFAULT '',
    GuestEmail          TEXT NOT NULL DEFAULT '',
    GuestHomepage       TEXT NOT NULL DEFAULT '',
    GuestImages         TEXT NOT NULL DEFAULT '',
    GuestFace           TEXT NOT NULL DEFAULT '',
    GuestIP             TEXT NOT NULL DEFAULT '',
    GuestTitle          TEXT NOT NULL DEFAULT '',
    GuestContent        TEXT NOT NULL DEFAULT '',
    GuestIsPrivate      BOOLEAN NOT NULL DEFAULT 0,
    GuestIsPassed       BOOLEAN NOT NULL DEFAULT 0,
    GuestReply          TEXT NOT NULL DEFAULT '',
    GuestReplyAdmin     TEXT NOT NULL DEFAULT '',
    GuestReplyDatetime  DATETIME NOT NULL DEFAULT (datetime('now','localtime')),
    GuestDatetime       DATETIME NOT NULL DEFAULT (datetime('now','localtime'))
);

-- Members, shared by the site and the forum. [password] and answer are upper-case MD5 hex.
-- The site (reg.aspx, guestbook.aspx) writes male; the forum (CUserLocator, bbs_view) uses sex.
-- birthday has no default: reg.aspx leaves it out when no year is given.
CREATE TABLE member (
    id           INTEGER PRIMARY KEY AUTOINCREMENT,
    [name]       TEXT NOT NULL DEFAULT '',
    [password]   TEXT NOT NULL DEFAULT '',
    email        TEXT NOT NULL DEFAULT '',
    qq           TEXT NOT NULL DEFAULT '',
    icq          TEXT NOT NULL DEFAULT '',
    msn          TEXT NOT NULL DEFAULT '',
    question     TEXT NOT NULL DEFAULT '',
    answer       TEXT NOT NULL DEFAULT '',
    male         BOOLEAN NOT NULL DEFAULT 0,
    homepage     TEXT NOT NULL DEFAULT '',
    birthday     DATETIME,
    realname     TEXT NOT NULL DEFAULT '',
    country      TEXT NOT NULL DEFAULT '',
    province     TEXT NOT NULL DEFAULT '',
    city         TEXT NOT NULL DEFAULT '',
    phone        TEXT NOT NULL DEFAULT '',
    address      TEXT NOT NULL DEFAULT '',
    postcode     TEXT NOT NULL DEFAULT '',
    bloodType    TEXT NOT NULL DEFAULT '',
    job          TEXT NOT NULL DEFAULT '',
    edu          TEXT NOT NULL DEFAULT '',
    school       TEXT NOT NULL DEFAULT '',
    [class]      TEXT NOT NULL DEFAULT '',
    sex          BOOLEAN NOT NULL DEFAULT 0,
    face         TEXT NOT NULL DEFAULT '',
    article_cnt  INTEGER NOT NULL DEFAULT 0,
    [等级]       TEXT NOT NULL DEFAULT '',
    [财产]       INTEGER NOT NULL DEFAULT 0,
    [经验]       INTEGER NOT NULL DEFAULT 0,
    [魅力]       INTEGER NOT NULL DEFAULT 0
);

-- Administrators. admin_login stores Session("admin_" & column) for every column.
-- flag 1 = full rights (admin_main), otherwise may only add news.
CREATE TABLE admin (
    id          INTEGER PRIMARY KEY AUTOINCREMENT,
    username    TEXT NOT NULL DEFAULT '',
    [password]  TEXT NOT NULL DEFAULT '',
    addnum      INTEGER NOT NULL DEFAULT 0,
    flag        INTEGER NOT NULL DEFAULT 0
);

-- Article comments.
CREATE TABLE remark (
    id           INTEGER PRIMARY KEY AUTOINCREMENT,
    articleID    INTEGER NOT NULL DEFAULT 0,
    username     TEXT NOT NULL DEFAULT '',
    body         TEXT NOT NULL DEFAULT '',
    face         INTEGER NOT NULL DEFAULT 0,
    ip           TEXT NOT NULL DEFAULT '',
    dateandtime  DATETIME NOT NULL DEFAULT (datetime('now','localtime'))
);

-- Styles; the row whose id equals the styleid setting is the default (bl.readstyle).
CREATE TABLE style (
    id            INTEGER PRIMARY KEY,
    PicBullet     TEXT NOT NULL DEFAULT '',
    PicNavBullet  TEXT NOT NULL DEFAULT '',
    Picnew1       TEXT NOT NULL DEFAULT ''
);

-- ---------------------------------------------------------------- forum (004_velbero, 005_dlls)

-- Boards. ParentID 0 = category (Depth 0, Child = number of boards, RootID = its own boardid, the
-- order of categories); boards have ParentID = category, Depth 1, RootID = category.
-- LastPost = "user$topicid$time$title$$1$1$2" (bbs_index1 reads parts 0, 2 and 3).
-- BoardMaster = names separated by '|'.
CREATE TABLE bbs_board (
    boardid      INTEGER PRIMARY KEY AUTOINCREMENT,
    BoardType    TEXT NOT NULL DEFAULT '',
    ParentID     INTEGER NOT NULL DEFAULT 0,
    Depth        INTEGER NOT NULL DEFAULT 0,
    Child        INTEGER NOT NULL DEFAULT 0,
    RootID       INTEGER NOT NULL DEFAULT 0,
    LastPost     TEXT NOT NULL DEFAULT '$0$$$$1$1$2',
    BoardMaster  TEXT NOT NULL DEFAULT '',
    readme       TEXT NOT NULL DEFAULT '',
    todayNum     INTEGER NOT NULL DEFAULT 0,
    TopicNum     INTEGER NOT NULL DEFAULT 0,
    PostNum      INTEGER NOT NULL DEFAULT 0
);

-- Topics. Child = number of replies. LastPost has the bbs_board format.
CREATE TABLE bbs_topic (
    TopicID       INTEGER PRIMARY KEY AUTOINCREMENT,
    BoardID       INTEGER NOT NULL DEFAULT 0,
    Title         TEXT NOT NULL DEFAULT '',
    PostUserName  TEXT NOT NULL DEFAULT '',
    PostUserID    INTEGER NOT NULL DEFAULT 0,
    DateAndTime   DATETIME NOT NULL DEFAULT (datetime('now','localtime')),
    LastPost      TEXT NOT NULL DEFAULT '$0$$$$1$1$2',
    LastPostTime  DATETIME NOT NULL DEFAULT (datetime('now','localtime')),
    hits          INTEGER NOT NULL DEFAULT 0,
    Child         INTEGER NOT NULL DEFAULT 0,
    istop         BOOLEAN NOT NULL DEFAULT 0,
    isbest        BOOLEAN NOT NULL DEFAULT 0,
    isvote        BOOLEAN NOT NULL DEFAULT 0
);

-- Posts. RootID = topic (CBBSLocator writes and lists by it, loadchildbbs reads it);
-- ParentID = topic as well in these rows. postuserid = member.id.
CREATE TABLE bbs_bbs1 (
    AnnounceID   INTEGER PRIMARY KEY AUTOINCREMENT,
    ParentID     INTEGER NOT NULL DEFAULT 0,
    RootID       INTEGER NOT NULL DEFAULT 0,
    postuserid   INTEGER NOT NULL DEFAULT 0,
    Topic        TEXT NOT NULL DEFAULT '',
    Body         TEXT NOT NULL DEFAULT '',
    UserName     TEXT NOT NULL DEFAULT '',
    DateAndTime  DATETIME NOT NULL DEFAULT (datetime('now','localtime')),
    ip           TEXT NOT NULL DEFAULT ''
);

-- Online users as DataForm1 reads and writes them (the running list is kept in memory, COnlineLocator).
CREATE TABLE online (
    actCome      TEXT NOT NULL DEFAULT '',
    actforip     TEXT NOT NULL DEFAULT '',
    boardid      INTEGER NOT NULL DEFAULT 0,
    browser      TEXT NOT NULL DEFAULT '',
    id           DOUBLE NOT NULL DEFAULT 0,
    ip           TEXT NOT NULL DEFAULT '',
    lastimebk    DATETIME NOT NULL DEFAULT (datetime('now','localtime')),
    startime     DATETIME NOT NULL DEFAULT (datetime('now','localtime')),
    stats        TEXT NOT NULL DEFAULT '',
    userclass    TEXT NOT NULL DEFAULT '',
    usergroupid  INTEGER NOT NULL DEFAULT 0,
    userhidden   INTEGER NOT NULL DEFAULT 0,
    userid       INTEGER NOT NULL DEFAULT 0,
    username     TEXT NOT NULL DEFAULT ''
);

-- ================================================================ seed rows

INSERT INTO [type] (typeid, [type]) VALUES (1, '文章');
INSERT INTO [type] (typeid, [type]) VALUES (2, '下载');

-- Fixed ids: 1 download category (admin_soft's default), 2 announcements (bl.addnewstart),
-- 3 recommended pictures (bl.addnewstart), 17 and 78 (admin_classadd's parents for custom
-- language and style; typeid 0 keeps them out of the article and download lists).
-- 4 and 5 are the home page sections, 6 and 7 their sub-categories, 8 a download sub-category.
INSERT INTO Aclass (classID, [class], parentID, depth, orderID, articleNum, typeid, cInNav, cInBar, canAdd, cTempid, cUrl, ccurl, pPath)
VALUES (1, '软件下载', 0, 0, 3, 2, 2, 0, -1, -1, 1, '', 'downlist.aspx', '0');
INSERT INTO Aclass (classID, [class], parentID, depth, orderID, articleNum, typeid, cInNav, cInBar, canAdd, cTempid, cUrl, ccurl, pPath)
VALUES (2, '网站公告', 0, 0, 4, 1, 1, 0, 0, 0, 1, '', 'list.aspx', '0');
INSERT INTO Aclass (classID, [class], parentID, depth, orderID, articleNum, typeid, cInNav, cInBar, canAdd, cTempid, cUrl, ccurl, pPath)
VALUES (3, '推荐图片', 0, 0, 5, 1, 1, 0, 0, 0, 1, '', 'list.aspx', '0');
INSERT INTO Aclass (classID, [class], parentID, depth, orderID, articleNum, typeid, cInNav, cInBar, canAdd, cTempid, cUrl, ccurl, pPath)
VALUES (4, '新闻中心', 0, 0, 1, 1, 1, -1, -1, -1, 1, '', 'list.aspx', '0');
INSERT INTO Aclass (classID, [class], parentID, depth, orderID, articleNum, typeid, cInNav, cInBar, canAdd, cTempid, cUrl, ccurl, pPath)
VALUES (5, '技术文章', 0, 0, 2, 1, 1, -1, -1, -1, 1, '', 'list.aspx', '0');
INSERT INTO Aclass (classID, [class], parentID, depth, orderID, articleNum, typeid, cInNav, cInBar, canAdd, cTempid, cUrl, ccurl, pPath)
VALUES (6, '国内新闻', 4, 1, 6, 2, 1, -1, -1, -1, 1, '', 'list.aspx', '4');
INSERT INTO Aclass (classID, [class], parentID, depth, orderID, articleNum, typeid, cInNav, cInBar, canAdd, cTempid, cUrl, ccurl, pPath)
VALUES (7, '编程开发', 5, 1, 7, 2, 1, -1, -1, -1, 1, '', 'list.aspx', '5');
INSERT INTO Aclass (classID, [class], parentID, depth, orderID, articleNum, typeid, cInNav, cInBar, canAdd, cTempid, cUrl, ccurl, pPath)
VALUES (8, '常用工具', 1, 1, 8, 1, 2, -1, -1, -1, 1, '', 'downlist.aspx', '1');
INSERT INTO Aclass (classID, [class], parentID, depth, orderID, articleNum, typeid, cInNav, cInBar, canAdd, cTempid, cUrl, ccurl, pPath)
VALUES (17, '自选语言', 0, 0, 17, 0, 0, 0, 0, 0, 0, '', '', '0');
INSERT INTO Aclass (classID, [class], parentID, depth, orderID, articleNum, typeid, cInNav, cInBar, canAdd, cTempid, cUrl, ccurl, pPath)
VALUES (78, '自选风格', 0, 0, 78, 0, 0, 0, 0, 0, 0, '', '', '0');

INSERT INTO article (articleid, title, classid, sireclass, hits, summary, titleimg, imgNews, dateandtime, content, aUrl, headline, topicid, highlight, Nkey, writer, writefrom)
VALUES (1, '本站正式开通', 2, 2, 15, '欢迎访问 Zendanex 网站。', '', 0, datetime('now','localtime','-6 days'),
'Zendanex 网站今天正式开通，欢迎大家访问，有意见请到留言本留言。', '', 0, 0, 0, '公告', 'admin', '本站');
INSERT INTO article (articleid, title, classid, sireclass, hits, summary, titleimg, imgNews, dateandtime, content, aUrl, headline, topicid, highlight, Nkey, writer, writefrom)
VALUES (2, '春天的校园', 3, 3, 8, '校园里的春景。', 'upload/spring.jpg', -1, datetime('now','localtime','-5 days'),
'<p><img src="upload/spring.jpg"></p><p>春天来了，校园里开满了鲜花。</p>', '', 0, 0, 0, '图片', 'admin', '本站');
INSERT INTO article (articleid, title, classid, sireclass, hits, summary, titleimg, imgNews, dateandtime, content, aUrl, headline, topicid, highlight, Nkey, writer, writefrom)
VALUES (3, '城市新建公园对市民开放', 6, 4, 42, '新建的城市公园本周起免费开放。', 'upload/park.jpg', -1, datetime('now','localtime','-4 days'),
'<p><img src="upload/park.jpg"></p><p>新建的城市公园本周起对市民免费开放，园内有湖泊、草坪和儿童游乐场。</p>', '', -1, 0, 0, '新闻', '记者', '本地新闻');
INSERT INTO article (articleid, title, classid, sireclass, hits, summary, titleimg, imgNews, dateandtime, content, aUrl, headline, topicid, highlight, Nkey, writer, writefrom)
VALUES (4, '本市举办读书节', 4, 4, 20, '读书节持续一个月。', '', 0, datetime('now','localtime','-3 days'),
'<p>本市第一届读书节开幕，活动持续一个月，各图书馆将举办讲座和书展。</p>', '', -1, 0, 0, '新闻', '记者', '本地新闻');
INSERT INTO article (articleid, title, classid, sireclass, hits, summary, titleimg, imgNews, dateandtime, content, aUrl, headline, topicid, highlight, Nkey, writer, writefrom)
VALUES (5, '地铁新线路年底通车', 6, 4, 31, '新线路共设十二座车站。', '', 0, datetime('now','localtime','-2 days'),
'<p>第一页：地铁新线路预计年底通车，全线共设十二座车站。</p>[Zendanex_Page]<p>第二页：新线路将连接城东和城西两个城区。</p>[Zendanex_Page]<p>第三页：通车后，两城区之间的路程将缩短到二十分钟。</p>', '', 0, 0, 0, '新闻', '记者', '本地新闻');
INSERT INTO article (articleid, title, classid, sireclass, hits, summary, titleimg, imgNews, dateandtime, content, aUrl, headline, topicid, highlight, Nkey, writer, writefrom)
VALUES (6, 'ASP.NET 入门', 7, 5, 56, '从零开始学习 ASP.NET。', '', 0, datetime('now','localtime','-2 days'),
'<p>ASP.NET 是用来开发动态网站的技术，本文介绍页面、控件和事件。</p>', '', -1, 0, 0, 'ASP.NET', 'admin', '本站');
INSERT INTO article (articleid, title, classid, sireclass, hits, summary, titleimg, imgNews, dateandtime, content, aUrl, headline, topicid, highlight, Nkey, writer, writefrom)
VALUES (7, '开发环境截图', 5, 5, 12, '我们使用的开发环境。', 'upload/ide.jpg', -1, datetime('now','localtime','-1 days'),
'<p><img src="upload/ide.jpg"></p><p>这是我们开发本站时使用的开发环境。</p>', '', 0, 0, 0, 'ASP.NET', 'admin', '本站');
INSERT INTO article (articleid, title, classid, sireclass, hits, summary, titleimg, imgNews, dateandtime, content, aUrl, headline, topicid, highlight, Nkey, writer, writefrom)
VALUES (8, '用 VB.NET 访问数据库', 7, 5, 9, '使用 OleDb 读写 Access 数据库。', '', 0, datetime('now','localtime'),
'<p>本文介绍如何用 OleDbConnection、OleDbCommand 和 OleDbDataAdapter 读写 Access 数据库。</p>', '', 0, 0, 0, 'ASP.NET', 'admin', '本站');

INSERT INTO download (sid, sname, classid, ssireclass, sdate, sbig, shit, sstar, stype, spt, syy, simg, sfrom, scom, smember, sinfo, sadd1, sadd2, s1, s2, memberid, skey, addinfo1, addinfo2)
VALUES (1, 'Zendanex 新闻系统 1.0', 1, 1, datetime('now','localtime','-5 days'), '1.2MB', 25, '5', '国产软件', 'Win2000/XP', '简体中文', '', '本站', 'Zendanex', 0,
'Zendanex 新闻发布系统，包括文章、下载、留言本和论坛。', 'zendanex10.zip', 'http://www.example.com/zendanex10.zip', -1, 0, 1, 'Zendanex', '本地下载1', '镜像下载');
INSERT INTO download (sid, sname, classid, ssireclass, sdate, sbig, shit, sstar, stype, spt, syy, simg, sfrom, scom, smember, sinfo, sadd1, s1, memberid, skey, addinfo1)
VALUES (2, 'Velbero 论坛 0.9', 1, 1, datetime('now','localtime','-3 days'), '800KB', 12, '4', '国产软件', 'Win2000/XP', '简体中文', '', '本站', 'Zendanex', 0,
'Velbero 论坛程序。', 'http://www.example.com/velbero09.zip', 0, 1, 'Zendanex', '下载地址1');
INSERT INTO download (sid, sname, classid, ssireclass, sdate, sbig, shit, sstar, stype, spt, syy, simg, sfrom, scom, smember, sinfo, sadd1, s1, memberid, skey, addinfo1)
VALUES (3, '简易文本编辑器', 8, 1, datetime('now','localtime','-1 days'), '300KB', 7, '3', '免费软件', 'Win98/2000/XP', '简体中文', '', '本站', '', 0,
'一个小巧的文本编辑器。', 'editor.zip', -1, 1, '编辑器', '本地下载1');

INSERT INTO guest (GuestId, GuestName, GuestType, GuestSex, GuestEmail, GuestImages, GuestFace, GuestIP, GuestTitle, GuestContent, GuestIsPrivate, GuestIsPassed, GuestReply, GuestReplyAdmin, GuestReplyDatetime, GuestDatetime)
VALUES (1, '小王', '0', '1', 'xiaowang@example.com', '1', '1', '127.0.0.1', '网站不错', '内容很丰富，希望多更新。', 0, -1, '谢谢支持！', 'admin', datetime('now','localtime','-3 days'), datetime('now','localtime','-4 days'));
INSERT INTO guest (GuestId, GuestName, GuestType, GuestSex, GuestEmail, GuestImages, GuestFace, GuestIP, GuestTitle, GuestContent, GuestIsPrivate, GuestIsPassed, GuestDatetime)
VALUES (2, 'test', '1', '1', 'test@example.com', '2', '1', '127.0.0.1', '给站长的话', '这是一条只有站长能看到的留言。', -1, -1, datetime('now','localtime','-2 days'));
INSERT INTO guest (GuestId, GuestName, GuestType, GuestSex, GuestEmail, GuestImages, GuestFace, GuestIP, GuestTitle, GuestContent, GuestIsPrivate, GuestIsPassed, GuestDatetime)
VALUES (3, '小李', '0', '0', 'xiaoli@example.com', '3', '1', '127.0.0.1', '请问如何下载', '下载页面里的软件怎么下载？', 0, -1, datetime('now','localtime','-1 days'));

-- test / test123 (upper-case MD5 of the password and of the answer 小白).
INSERT INTO member (id, [name], [password], email, question, answer, male, birthday, realname, country, province, city, [class], sex, face, article_cnt, [等级], [财产], [经验], [魅力])
VALUES (1, 'test', 'CC03E747A6AFBBCBF8BE7668ACFEBEE5', 'test@example.com', '我的宠物叫什么？', 'DE30F03B6683E62AFF82FF43EB1E5A68', -1, '1985-06-15 00:00:00',
'测试', '中国', '北京', '北京', '', -1, 'images/face/face.gif', 3, '初手上路', 100, 10, 10);

-- admin / admin888
INSERT INTO admin (id, username, [password], addnum, flag) VALUES (1, 'admin', '7FEF6171469E80D32C0559F88B377245', 0, 1);

INSERT INTO remark (id, articleID, username, body, face, ip, dateandtime)
VALUES (1, 3, '小王', '公园很漂亮，周末去看看。', 1, '127.0.0.1', datetime('now','localtime','-3 days'));
INSERT INTO remark (id, articleID, username, body, face, ip, dateandtime)
VALUES (2, 6, 'test', '写得很清楚，谢谢！', 2, '127.0.0.1', datetime('now','localtime','-1 days'));

INSERT INTO style (id, PicBullet, PicNavBullet, Picnew1) VALUES (1, 'pic/bullet.gif', 'pic/navbullet.gif', 'pic/new.gif');

-- Forum: categories 1 and 4; boards 2 and 3 under 1, board 5 under 4.
-- Board 2 holds topics 1 (one reply) and 2 (no reply): TopicNum 2, PostNum 3.
INSERT INTO bbs_board (boardid, BoardType, ParentID, Depth, Child, RootID, LastPost, BoardMaster, readme, todayNum, TopicNum, PostNum)
VALUES (1, '综合讨论区', 0, 0, 2, 1, 'test$2$' || datetime('now','localtime','-1 days') || '$使用 Zendanex 的几个问题$$1$1$2', 'admin', '综合话题', 0, 2, 3);
INSERT INTO bbs_board (boardid, BoardType, ParentID, Depth, Child, RootID, LastPost, BoardMaster, readme, todayNum, TopicNum, PostNum)
VALUES (2, '灌水乐园', 1, 1, 0, 1, 'test$2$' || datetime('now','localtime','-1 days') || '$使用 Zendanex 的几个问题$$1$1$2', 'admin|test', '随便聊聊，请文明发言。', 0, 2, 3);
INSERT INTO bbs_board (boardid, BoardType, ParentID, Depth, Child, RootID, LastPost, BoardMaster, readme, todayNum, TopicNum, PostNum)
VALUES (3, '建议反馈', 1, 1, 0, 1, '$0$$$$1$1$2', 'admin', '对本站的意见和建议。', 0, 0, 0);
INSERT INTO bbs_board (boardid, BoardType, ParentID, Depth, Child, RootID, LastPost, BoardMaster, readme, todayNum, TopicNum, PostNum)
VALUES (4, '技术交流区', 0, 0, 1, 4, '$0$$$$1$1$2', 'admin', '技术话题', 0, 0, 0);
INSERT INTO bbs_board (boardid, BoardType, ParentID, Depth, Child, RootID, LastPost, BoardMaster, readme, todayNum, TopicNum, PostNum)
VALUES (5, 'ASP.NET 开发', 4, 1, 0, 4, '$0$$$$1$1$2', 'admin|test', 'ASP.NET 和 VB.NET 开发交流。', 0, 0, 0);

INSERT INTO bbs_topic (TopicID, BoardID, Title, PostUserName, PostUserID, DateAndTime, LastPost, LastPostTime, hits, Child, istop, isbest, isvote)
VALUES (1, 2, '论坛开张了', 'test', 1, datetime('now','localtime','-3 days'),
'test$1$' || datetime('now','localtime','-2 days') || '$回复：论坛开张了$$1$1$2', datetime('now','localtime','-2 days'), 12, 1, -1, 0, 0);
INSERT INTO bbs_topic (TopicID, BoardID, Title, PostUserName, PostUserID, DateAndTime, LastPost, LastPostTime, hits, Child, istop, isbest, isvote)
VALUES (2, 2, '使用 Zendanex 的几个问题', 'test', 1, datetime('now','localtime','-1 days'),
'test$2$' || datetime('now','localtime','-1 days') || '$使用 Zendanex 的几个问题$$1$1$2', datetime('now','localtime','-1 days'), 5, 0, 0, 0, 0);

INSERT INTO bbs_bbs1 (AnnounceID, ParentID, RootID, postuserid, Topic, Body, UserName, DateAndTime, ip)
VALUES (1, 1, 1, 1, '论坛开张了', '大家好，论坛今天开张，欢迎大家来灌水！', 'test', datetime('now','localtime','-3 days'), '127.0.0.1');
INSERT INTO bbs_bbs1 (AnnounceID, ParentID, RootID, postuserid, Topic, Body, UserName, DateAndTime, ip)
VALUES (2, 1, 1, 1, '回复：论坛开张了', '沙发！[b]恭喜[/b]', 'test', datetime('now','localtime','-2 days'), '127.0.0.1');
INSERT INTO bbs_bbs1 (AnnounceID, ParentID, RootID, postuserid, Topic, Body, UserName, DateAndTime, ip)
VALUES (3, 2, 2, 1, '使用 Zendanex 的几个问题', '请问后台的默认账号是什么？上传的图片放在哪个目录？', 'test', datetime('now','localtime','-1 days'), '127.0.0.1');

COMMIT;
