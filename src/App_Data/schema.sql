-- The tables that the domain classes use; safe to run again.
CREATE TABLE IF NOT EXISTS hospital_setting (
    ho_code      varchar(20) PRIMARY KEY,
    remark_param char(1)     NOT NULL DEFAULT 'N'
);

CREATE TABLE IF NOT EXISTS cancel_reason (
    rs_code  varchar(20)  PRIMARY KEY,
    rsc_desc varchar(200) NOT NULL,
    rs_type  char(1)      NOT NULL
);

CREATE TABLE IF NOT EXISTS assessment (
    ho_code       varchar(20) NOT NULL,
    assess_no     varchar(30) NOT NULL,
    cancelled     boolean     NOT NULL DEFAULT FALSE,
    cancel_remark varchar(250),
    cancelled_at  timestamp,
    PRIMARY KEY (ho_code, assess_no)
);

CREATE TABLE IF NOT EXISTS menu (
    menu_id       varchar(20)  PRIMARY KEY,
    menu_name     varchar(100) NOT NULL,
    menu_url      varchar(500) NOT NULL,
    menu_group_id integer      NOT NULL,
    menu_group    varchar(100) NOT NULL,
    module_code   varchar(10)  NOT NULL
);

CREATE TABLE IF NOT EXISTS user_menu (
    ho_code   varchar(20) NOT NULL,
    user_code varchar(20) NOT NULL,
    menu_id   varchar(20) NOT NULL REFERENCES menu,
    PRIMARY KEY (ho_code, user_code, menu_id)
);
