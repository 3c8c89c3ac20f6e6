-- Sample database for the ODBC wizards and tests; loaded by scripts/setup-databases.sh into
-- MariaDB and PostgreSQL alike (plain SQL both accept). Reloading starts from these rows again.
DROP TABLE IF EXISTS orders;
DROP TABLE IF EXISTS customers;

CREATE TABLE customers (
    customer_id  INTEGER       NOT NULL PRIMARY KEY,
    name         VARCHAR(100)  NOT NULL,
    city         VARCHAR(50),
    credit_limit DECIMAL(10,2),
    joined_on    DATE
);

CREATE TABLE orders (
    order_id     INTEGER       NOT NULL PRIMARY KEY,
    customer_id  INTEGER       NOT NULL,
    product      VARCHAR(100)  NOT NULL,
    quantity     INTEGER       NOT NULL,
    amount       DECIMAL(10,2) NOT NULL,
    order_date   DATE          NOT NULL,
    FOREIGN KEY (customer_id) REFERENCES customers (customer_id)
);

INSERT INTO customers (customer_id, name, city, credit_limit, joined_on) VALUES
    (1, 'Alder Trading',    'Leeds',     5000.00, '2021-03-14'),
    (2, 'Birch & Sons',     'York',      2500.50, '2021-07-02'),
    (3, 'Cedar Logistics',  'Hull',     12000.00, '2022-01-19'),
    (4, 'Dogwood Ltd',      'Leeds',      750.00, '2022-05-30'),
    (5, 'Elm Street Cafe',  'Bradford',  1000.00, '2023-02-11');

INSERT INTO orders (order_id, customer_id, product, quantity, amount, order_date) VALUES
    (101, 1, 'Pallet wrap',     10,  129.90, '2024-01-05'),
    (102, 1, 'Cardboard boxes', 200, 340.00, '2024-01-12'),
    (103, 2, 'Packing tape',    24,   57.36, '2024-02-01'),
    (104, 3, 'Pallet wrap',     40,  519.60, '2024-02-14'),
    (105, 3, 'Forklift hire',    1,  850.00, '2024-03-03'),
    (106, 4, 'Cardboard boxes', 50,   85.00, '2024-03-18'),
    (107, 5, 'Coffee beans',    12,  143.40, '2024-04-02'),
    (108, 2, 'Bubble wrap',      5,   42.75, '2024-04-20'),
    (109, 3, 'Packing tape',    48,  114.72, '2024-05-09'),
    (110, 1, 'Forklift hire',    2, 1700.00, '2024-05-27');
