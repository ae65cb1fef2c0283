CREATE TABLE IF NOT EXISTS users (
    user_id serial PRIMARY KEY,
    user_name text UNIQUE
);

CREATE TABLE IF NOT EXISTS participant (
    participant_id serial PRIMARY KEY,
    last_name text,
    first_name text,
    date_of_birth date,
    archive_type int,
    archive_comment text,
    archived_by int REFERENCES users,
    archived_date timestamp
);
