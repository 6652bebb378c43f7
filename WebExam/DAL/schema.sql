-- 网络考试系统的数据库结构；BLL.Install.InstallApplication 在空库上执行（可重复执行）。
-- 部门树：同级部门按 orderNo 排列；selfRegEx 为自助注册账号的有效天数（NULL 为长期）。
CREATE TABLE IF NOT EXISTS department (
    departId BIGINT AUTO_INCREMENT PRIMARY KEY,
    parentId BIGINT NOT NULL DEFAULT 0,
    departName VARCHAR(100) NOT NULL,
    aliasName VARCHAR(100) NULL,
    orderNo INT NOT NULL DEFAULT 0,
    selfReg TINYINT(1) NOT NULL DEFAULT 0,
    selfRegEx INT NULL,
    selfModifyProfile TINYINT(1) NOT NULL DEFAULT 0
) DEFAULT CHARSET=utf8mb4;

-- 用户：checkCode 为找回密码邮件中的校验码（用过即清空）；lockedExamState 由“解锁用户”清除。
CREATE TABLE IF NOT EXISTS users (
    userId VARCHAR(50) PRIMARY KEY,
    password VARCHAR(50) NOT NULL,
    userName VARCHAR(50) NULL,
    departId BIGINT NOT NULL DEFAULT 0,
    lifeToDate DATETIME NULL,
    lockedExamState TINYINT(1) NOT NULL DEFAULT 0,
    email VARCHAR(100) NULL,
    question VARCHAR(100) NULL,
    answer VARCHAR(100) NULL,
    birthday DATETIME NULL,
    isMan TINYINT(1) NOT NULL DEFAULT 1,
    checkCode VARCHAR(50) NULL
) DEFAULT CHARSET=utf8mb4;

-- 用户的角色；rangeId 是角色的范围（部门或科目的编号，0 为全部）。
CREATE TABLE IF NOT EXISTS user_roles (
    userId VARCHAR(50) NOT NULL,
    role INT NOT NULL,
    rangeId BIGINT NOT NULL DEFAULT 0,
    PRIMARY KEY (userId, role, rangeId)
) DEFAULT CHARSET=utf8mb4;

-- 科目树：同级科目按 orderNo 排列；testSecure 为题库只对管理者和 store_users 中的用户开放，
-- paperSecure 与它一同设置，cmsSecure 为科目中的内容须审核后发布。
CREATE TABLE IF NOT EXISTS subject (
    subjectId BIGINT AUTO_INCREMENT PRIMARY KEY,
    parentId BIGINT NOT NULL DEFAULT 0,
    subjectName VARCHAR(100) NOT NULL,
    orderNo INT NOT NULL DEFAULT 0,
    testSecure TINYINT(1) NOT NULL DEFAULT 0,
    paperSecure TINYINT(1) NOT NULL DEFAULT 0,
    cmsSecure TINYINT(1) NOT NULL DEFAULT 0
) DEFAULT CHARSET=utf8mb4;

-- 可以使用不开放的题库（testSecure）的用户。
CREATE TABLE IF NOT EXISTS store_users (
    subjectId BIGINT NOT NULL,
    userId VARCHAR(50) NOT NULL,
    PRIMARY KEY (subjectId, userId)
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS log (
    logId BIGINT AUTO_INCREMENT PRIMARY KEY,
    logTime DATETIME(6) NOT NULL,
    userId VARCHAR(50) NULL,
    ip VARCHAR(50) NULL,
    message TEXT NOT NULL
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS online_users (
    userId VARCHAR(50) PRIMARY KEY,
    ip VARCHAR(50) NULL,
    lastTime DATETIME NOT NULL
) DEFAULT CHARSET=utf8mb4;

-- 内容：kind 为 BLL.Content.contentEnum（1 文章，2 新闻，3 练习），status 为审核状态（0 待审核，1 未通过，2 已发布）；
-- subjectId 为所在科目（新闻为 -1）；文章与新闻的正文在 data/cms/<contentId>.html，练习的网址在 link。
CREATE TABLE IF NOT EXISTS content (
    contentId BIGINT AUTO_INCREMENT PRIMARY KEY,
    kind INT NOT NULL,
    userId VARCHAR(50) NOT NULL,
    subject VARCHAR(200) NOT NULL,
    subjectId BIGINT NOT NULL DEFAULT -1,
    status INT NOT NULL DEFAULT 0,
    link VARCHAR(255) NULL,
    addTime DATETIME NOT NULL
) DEFAULT CHARSET=utf8mb4;

-- 题库：科目的知识点，以及试题所属的知识点（testType 为试题的种类 0…5，即表 t0…t5）。
CREATE TABLE IF NOT EXISTS keypoint (
    keyPointId BIGINT AUTO_INCREMENT PRIMARY KEY,
    subjectId BIGINT NOT NULL,
    keyPoint VARCHAR(100) NOT NULL
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS test_keypoint (
    testType TINYINT NOT NULL,
    testId BIGINT NOT NULL,
    keyPointId BIGINT NOT NULL,
    PRIMARY KEY (testType, testId, keyPointId)
) DEFAULT CHARSET=utf8mb4;

-- 试题表 t0…t5，每种试题一个；列的次序即试题编辑页按序号读取的次序。共有的列：subjectId 所在科目，
-- degree 难度（1…5），userId 录入者，answerIsPlain 文字为纯文本（否则为 HTML），note 注释，createTime、modifyTime。
-- t0 单选题：题干 test，选项 xxA…xxF（A、B 必填），选各项所得的分值 sA…sF（满分为 1）。
CREATE TABLE IF NOT EXISTS t0 (
    testId BIGINT AUTO_INCREMENT PRIMARY KEY,
    subjectId BIGINT NOT NULL,
    degree TINYINT UNSIGNED NOT NULL,
    userId VARCHAR(50) NOT NULL,
    answerIsPlain TINYINT(1) NOT NULL,
    test TEXT NOT NULL,
    xxA TEXT NOT NULL, xxB TEXT NOT NULL, xxC TEXT NULL, xxD TEXT NULL, xxE TEXT NULL, xxF TEXT NULL,
    sA DECIMAL(8,4) NOT NULL, sB DECIMAL(8,4) NOT NULL, sC DECIMAL(8,4) NOT NULL,
    sD DECIMAL(8,4) NOT NULL, sE DECIMAL(8,4) NOT NULL, sF DECIMAL(8,4) NOT NULL,
    createTime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
    modifyTime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
    note TEXT NULL
) DEFAULT CHARSET=utf8mb4;

-- t1 多选题：题干、选项 xxA…xxF，答案（选项字母的组合）keyA…keyD 及其分值 sA…sD，其他答案的分值 sOther。
CREATE TABLE IF NOT EXISTS t1 (
    testId BIGINT AUTO_INCREMENT PRIMARY KEY,
    subjectId BIGINT NOT NULL,
    degree TINYINT UNSIGNED NOT NULL,
    userId VARCHAR(50) NOT NULL,
    answerIsPlain TINYINT(1) NOT NULL,
    test TEXT NOT NULL,
    xxA TEXT NOT NULL, xxB TEXT NOT NULL, xxC TEXT NULL, xxD TEXT NULL, xxE TEXT NULL, xxF TEXT NULL,
    keyA VARCHAR(20) NULL, keyB VARCHAR(20) NULL, keyC VARCHAR(20) NULL, keyD VARCHAR(20) NULL,
    sA DECIMAL(8,4) NOT NULL, sB DECIMAL(8,4) NOT NULL, sC DECIMAL(8,4) NOT NULL, sD DECIMAL(8,4) NOT NULL,
    sOther DECIMAL(8,4) NOT NULL,
    createTime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
    modifyTime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
    note TEXT NULL
) DEFAULT CHARSET=utf8mb4;

-- t2 填空题：题干 test，答案 testKey（KeyPaperSystem 的 key 元素的 XML）。
CREATE TABLE IF NOT EXISTS t2 (
    test TEXT NOT NULL,
    testId BIGINT AUTO_INCREMENT PRIMARY KEY,
    testKey TEXT NOT NULL,
    subjectId BIGINT NOT NULL,
    degree TINYINT UNSIGNED NOT NULL,
    userId VARCHAR(50) NOT NULL,
    answerIsPlain TINYINT(1) NOT NULL,
    createTime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
    note TEXT NULL,
    modifyTime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP
) DEFAULT CHARSET=utf8mb4;

-- t3 判断题：题干 test，答“错”与答“对”所得的分值 scoreNo、scoreYes（-1…1）。
CREATE TABLE IF NOT EXISTS t3 (
    testId BIGINT AUTO_INCREMENT PRIMARY KEY,
    subjectId BIGINT NOT NULL,
    degree TINYINT UNSIGNED NOT NULL,
    userId VARCHAR(50) NOT NULL,
    answerIsPlain TINYINT(1) NOT NULL,
    test TEXT NOT NULL,
    createTime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
    scoreNo DECIMAL(8,4) NOT NULL,
    scoreYes DECIMAL(8,4) NOT NULL,
    note TEXT NULL,
    modifyTime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP
) DEFAULT CHARSET=utf8mb4;

-- t4 问答题：题干 test，参考答案 testKey；列与 t2 相同。
CREATE TABLE IF NOT EXISTS t4 LIKE t2;

-- t5 选择题：没有题干，选项 xxA…xxD（A、B 必填）及其分值 sA…sD。
CREATE TABLE IF NOT EXISTS t5 (
    testId BIGINT AUTO_INCREMENT PRIMARY KEY,
    subjectId BIGINT NOT NULL,
    degree TINYINT UNSIGNED NOT NULL,
    userId VARCHAR(50) NOT NULL,
    answerIsPlain TINYINT(1) NOT NULL,
    xxA TEXT NOT NULL, xxB TEXT NOT NULL, xxC TEXT NULL, xxD TEXT NULL,
    sA DECIMAL(8,4) NOT NULL, sB DECIMAL(8,4) NOT NULL, sC DECIMAL(8,4) NOT NULL, sD DECIMAL(8,4) NOT NULL,
    note TEXT NULL,
    createTime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
    modifyTime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP
) DEFAULT CHARSET=utf8mb4;

-- 试卷：userId 的试卷，文件在 Common.Configuration.myPaperScriptPath(userId)/<paperId>/；paperType 1 为标准试卷，2 为整页试卷。
CREATE TABLE IF NOT EXISTS paper (
    paperId BIGINT AUTO_INCREMENT PRIMARY KEY,
    userId VARCHAR(50) NOT NULL,
    title VARCHAR(200) NOT NULL,
    subjectId BIGINT NOT NULL,
    paperType INT NOT NULL,
    addTime DATETIME NOT NULL
) DEFAULT CHARSET=utf8mb4;

-- 考试：由 administrator 用自己的试卷 paperId 建立，试卷文件复制在 Common.Configuration.examPath(examId) 中；
-- randOrder 为试题次序（0 固定，1 随机，2 分页随机），displayScore 为成绩公布程度（0 不公布，1 只公布成绩，2 全部公布），
-- freeEnter 为考生可自行报名，endCheckTask 为阅卷已结束。
CREATE TABLE IF NOT EXISTS exam (
    examId VARCHAR(50) PRIMARY KEY,
    paperId BIGINT NOT NULL,
    title VARCHAR(200) NOT NULL,
    administrator VARCHAR(50) NOT NULL,
    startTime DATETIME NOT NULL,
    endTime DATETIME NOT NULL,
    timeLen INT NOT NULL,
    randOrder INT NOT NULL DEFAULT 0,
    displayScore INT NOT NULL DEFAULT 0,
    testsInOnePage TINYINT(1) NOT NULL DEFAULT 1,
    lockedPaper TINYINT(1) NOT NULL DEFAULT 0,
    enterLimitation INT NOT NULL DEFAULT 0,
    useLevelForResult TINYINT(1) NOT NULL DEFAULT 0,
    freeEnter TINYINT(1) NOT NULL DEFAULT 0,
    endCheckTask TINYINT(1) NOT NULL DEFAULT 0
) DEFAULT CHARSET=utf8mb4;

-- 考试的考生：ip1–ip2 为允许的机器地址范围（NULL 不限），enterTime/submitTime 为进入与交卷的时间，enterCount 为领试卷（进入考试）的次数，answers 为保存的答案（XML），autoScore 为交卷时自动给的分，score 为成绩（自动给的分加阅卷给的分）。
CREATE TABLE IF NOT EXISTS examinee (
    examId VARCHAR(50) NOT NULL,
    userId VARCHAR(50) NOT NULL,
    ip1 VARCHAR(15) NULL,
    ip2 VARCHAR(15) NULL,
    enterTime DATETIME NULL,
    submitTime DATETIME NULL,
    enterCount INT NOT NULL DEFAULT 0,
    answers MEDIUMTEXT NULL,
    autoScore DECIMAL(8,2) NULL,
    score DECIMAL(8,2) NULL,
    PRIMARY KEY (examId, userId)
) DEFAULT CHARSET=utf8mb4;

-- 按等级给成绩的考试的等级：成绩不低于 minScore 的得 grade。
CREATE TABLE IF NOT EXISTS exam_grade (
    examId VARCHAR(50) NOT NULL,
    grade VARCHAR(50) NOT NULL,
    minScore DECIMAL(8,2) NOT NULL,
    PRIMARY KEY (examId, grade)
) DEFAULT CHARSET=utf8mb4;

-- 到 endTime 为止已结束的考试（ExamEndDatePage）。
CREATE PROCEDURE IF NOT EXISTS sl_exam_finish(IN endTime DATETIME)
    SELECT x.examId AS 编号, x.title AS 试卷, x.administrator AS 管理者, x.startTime AS 开始, x.endTime AS 结束,
           (SELECT COUNT(*) FROM examinee e WHERE e.examId=x.examId) AS 考生, (SELECT COUNT(*) FROM examinee e WHERE e.examId=x.examId AND e.submitTime IS NOT NULL) AS 交卷
    FROM exam x WHERE x.endTime<=endTime ORDER BY x.endTime DESC;

-- 阅卷组：考试 examId 的阅卷人 checker 在第 groupNo 组（从 1 起）。
CREATE TABLE IF NOT EXISTS checker_group (
    examId VARCHAR(50) NOT NULL,
    checker VARCHAR(50) NOT NULL,
    groupNo INT NOT NULL,
    PRIMARY KEY (examId, checker)
) DEFAULT CHARSET=utf8mb4;

-- 阅卷分配：第 groupNo 组阅试题 keyId（testClass c 为填空题，e 为问答题）。
CREATE TABLE IF NOT EXISTS check_assign (
    examId VARCHAR(50) NOT NULL,
    testClass CHAR(1) NOT NULL,
    keyId VARCHAR(50) NOT NULL,
    groupNo INT NOT NULL,
    PRIMARY KEY (examId, testClass, keyId)
) DEFAULT CHARSET=utf8mb4;

-- 考生的填空题（examinee_key_t2）与问答题（examinee_key_t4）答案，交卷时写入，待阅卷：keyType 为题型（2、4），
-- content 为标准答案，keyAddr 为空的序号；checker 为领到它的阅卷人，score 为给的分数（未阅为 NULL）。
CREATE TABLE IF NOT EXISTS examinee_key_t2 (
    sn INT AUTO_INCREMENT PRIMARY KEY,
    examineeId VARCHAR(50) NOT NULL,
    testId BIGINT NOT NULL,
    keyType SMALLINT NOT NULL,
    answer TEXT NULL,
    score DECIMAL(8,2) NULL,
    checker VARCHAR(50) NULL,
    examId VARCHAR(50) NOT NULL,
    content TEXT NULL,
    keyAddr INT NOT NULL DEFAULT 1,
    maxScore DECIMAL(8,2) NOT NULL DEFAULT 0
) DEFAULT CHARSET=utf8mb4;
CREATE TABLE IF NOT EXISTS examinee_key_t4 LIKE examinee_key_t2;

-- 用户组（我的用户组）：用户 owner 自己的用户组 groupId，每个成员 userId 一行；加考生时可按组加入。
CREATE TABLE IF NOT EXISTS user_group (
    groupId BIGINT NOT NULL,
    owner VARCHAR(50) NOT NULL,
    userId VARCHAR(50) NOT NULL,
    PRIMARY KEY (groupId, userId)
) DEFAULT CHARSET=utf8mb4;
