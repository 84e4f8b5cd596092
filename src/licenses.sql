-- Licence tables read and written by LicensesModule (MariaDB/MySQL). Serialized lists are JSON text.
CREATE TABLE project_clients (
    id INT AUTO_INCREMENT PRIMARY KEY,
    name VARCHAR(255) NOT NULL
);

CREATE TABLE project_licenses (
    id INT AUTO_INCREMENT PRIMARY KEY,
    client_id INT,
    activation_code VARCHAR(255) NOT NULL,
    used_connections INT NOT NULL DEFAULT 0,
    max_connections INT NOT NULL,
    creation_date DATETIME NOT NULL,
    expiration_date DATETIME NOT NULL,
    serials_associated TEXT NOT NULL,
    available_products TEXT NOT NULL,
    is_active BOOLEAN NOT NULL,
    admin_role BOOLEAN NOT NULL DEFAULT 0
);
