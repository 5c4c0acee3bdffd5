-- XPTrackClient client database (SQLite): the tables and columns that the program reads and writes
CREATE TABLE IF NOT EXISTS zones (id INTEGER PRIMARY KEY, name TEXT);
CREATE TABLE IF NOT EXISTS companies (id INTEGER PRIMARY KEY, name TEXT);
CREATE TABLE IF NOT EXISTS jobs (id INTEGER PRIMARY KEY, name TEXT);
CREATE TABLE IF NOT EXISTS users (id INTEGER PRIMARY KEY, first_name TEXT, last_name TEXT, company_id INTEGER, deleted_at TEXT);
CREATE TABLE IF NOT EXISTS badges (user_id INTEGER, badge_no TEXT, deleted_at TEXT);
CREATE TABLE IF NOT EXISTS users_pictures (user_id INTEGER, picture BLOB);
CREATE TABLE IF NOT EXISTS categories (id INTEGER PRIMARY KEY);
CREATE TABLE IF NOT EXISTS item_statuses (id INTEGER PRIMARY KEY, name TEXT);
CREATE TABLE IF NOT EXISTS catalog_items (id INTEGER PRIMARY KEY, description TEXT, manufacturer_id INTEGER, category_id INTEGER);
CREATE TABLE IF NOT EXISTS catalog_items_pictures (catalog_item_id INTEGER, picture BLOB);
CREATE TABLE IF NOT EXISTS items (id INTEGER PRIMARY KEY, stock_no TEXT, serial_number TEXT, description TEXT, item_type INTEGER, status INTEGER, catalog_item_id INTEGER, deleted_at TEXT);
CREATE TABLE IF NOT EXISTS items_pictures (item_id INTEGER, picture BLOB);
CREATE TABLE IF NOT EXISTS issued_items (id INTEGER PRIMARY KEY, item_id INTEGER, entity_id INTEGER, entity_type TEXT, quantity INTEGER, created_locally INTEGER, deleted_at TEXT);
CREATE TABLE IF NOT EXISTS items_zones (id INTEGER PRIMARY KEY, item_id INTEGER, zone_id INTEGER, on_hand INTEGER, total_count INTEGER, created_locally INTEGER, deleted_at TEXT);
