CREATE TABLE IF NOT EXISTS licence (
  licence_id INT AUTO_INCREMENT PRIMARY KEY,
  licence_pc_name VARCHAR(255) NOT NULL,
  licence_login_status BOOLEAN NOT NULL DEFAULT FALSE
);

CREATE TABLE IF NOT EXISTS `authorization` (
  auth_batch_id INT NOT NULL,
  auth_adapterType VARCHAR(255),
  auth_description VARCHAR(255),
  auth_guid VARCHAR(255),
  auth_macaddress VARCHAR(17),
  auth_pnpdeviceid VARCHAR(255),
  auth_status INT NOT NULL DEFAULT 0
);
